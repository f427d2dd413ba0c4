#Region " Imports "
Imports System.Math
Imports System.Drawing
Imports System.Collections
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.VSAPassthroughInterface
#End Region

' ************************************************************
' NonCS_DrawingLogic
' ************************************************************
Partial Public Class NonCS_DrawingLogic : Inherits VSAPKLibrary

#Region "Internal enums and classes"

	''' <summary>
	''' Defines where a dimension can be placed horizontally on the drawing
	''' </summary>
	''' <remarks>These must always exist so enough room is left to place a dimension</remarks>
	Public Enum HorizontalDimensionLocations
		''' <summary>
		''' DrawingExtensions.OppositeLocation maps Top and Bottom to each other. A new member needs
		''' a matching case there, or that call throws.
		''' </summary>
		Top = 0
		Bottom = 1
	End Enum

	''' <summary>
	''' Defines where a dimension can be placed vertically on the drawing
	''' </summary>
	''' <remarks>These must always exist so enough room is left to place a dimension</remarks>
	Public Enum VerticalDimensionLocations
		''' <summary>
		''' OppositeLocation pairs Left with Right and NextToUnitShortSide with
		''' OppositeUnitShortSide. A new member needs a case there, or that call throws.
		''' </summary>
		Left = 0
		Right = 1
		''' <summary>
		''' Only applies to Unit or Corner Unit Short Side dimensions
		''' </summary>
		NextToUnitShortSide = 2
		''' <summary>
		''' Only applies to Unit or Corner Unit Short Side dimensions
		''' </summary>
		OppositeUnitShortSide = 3
    End Enum

    Public Enum DimensionOrientation
        ''' <summary>
        ''' Appears on left or right of unit
        ''' </summary>
        Vertical = 0
        ''' <summary>
        ''' Appears on top or bottom of unit
        ''' </summary>
        Horizontal = 1
    End Enum

    Public Enum DimensionFacingDirections
    ''' <summary>
    ''' If the location is TOP or BOTTOM, facing direction will be horizontal. 
    ''' If the location is LEFT or RIGHT, facing direction will be vertical. 
    ''' If the location is any other quadrant specific location, facing direction will be the same as those specified in the ComponentLocations enumeration but with the "Side" suffix applied.
    ''' </summary>
        Standard = 0
    ''' <summary>
    ''' If the location is TOP or BOTTOM, facing direction will be INSIDE TOWARD. 
    ''' If the location is LEFT or RIGHT, facing direction will be INSIDE LEFT. 
    ''' If the location is any other quadrant specific location, facing direction will be INSIDE.
    ''' </summary>
        Inward = 1
    ''' <summary>
    ''' If the location is TOP or BOTTOM, facing direction will be OUTSIDE AWAY. 
    ''' If the location is LEFT or RIGHT, facing direction will be OUTSIDE RIGHT. 
    ''' If the location is any other quadrant specific location, facing direction will be OUTSIDE.
    ''' </summary>
    Outward = 2

    End Enum

    Public Enum DimensionDisplayTypes
        DecimalDisplay = 0
        FractionalDisplay = 1
    End Enum

    Public Enum DimensionLineMeasurementPointLocation
        None = 0
        Highest = 1
        Lowest = 2
    End Enum

    <Obsolete("Suspected to be unused")>
    Public Enum GrilleBarBisectionTypes
        NotSpecified = 0
        FullBisection = 1
        PartialBisection = 2
        NoBisection = 3
    End Enum

    Partial Public Class DimensionDrawingDetail

        ''' <summary>
        ''' Gets or sets the font family to be used for the dimension
        ''' </summary>
        Public Property FontFamily() As String
            Get
                Return sFontFamily
            End Get
            Set(ByVal Value As String)
                ' VB string comparison treats Nothing and "" as equal. Setting "" while the value
                ' is Nothing therefore leaves it Nothing, and the reverse also holds.
                If sFontFamily <> Value Then sFontFamily = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether or not the dimension is to be drawn
        ''' </summary>
        Public Property Draw() As Boolean
            Get
                Return bDraw
            End Get
            Set(ByVal Value As Boolean)
                ' For a Boolean, the guard gives the same result as a plain assignment, as used by
                ' ShowFrameMajorRadius and ShowFrameMinorRadius below.
                If bDraw <> Value Then bDraw = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether or not to display the width dimension
        ''' </summary>
        Public Property ShowWidth() As Boolean
            Get
                Return bShowWidth
            End Get
            Set(ByVal Value As Boolean)
                If bShowWidth <> Value Then bShowWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether or not to display the height dimension
        ''' </summary>
        Public Property ShowHeight() As Boolean
            Get
                Return bShowHeight
            End Get
            Set(ByVal Value As Boolean)
                If bShowHeight <> Value Then bShowHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether or not to display the short side dimension
        ''' </summary>
        Public Property ShowShortSide() As Boolean
            Get
                Return bShowShortSide
            End Get
            Set(ByVal Value As Boolean)
                If bShowShortSide <> Value Then bShowShortSide = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether or not to display the radius dimension
        ''' </summary>
        Public Property ShowRadius() As Boolean
            Get
                Return bShowRadius
            End Get
            Set(ByVal Value As Boolean)
                If bShowRadius <> Value Then bShowRadius = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether or not to display the frame major radius dimension
        ''' </summary>
        Public Property ShowFrameMajorRadius() As Boolean
            Get
                Return bShowFrameMajorRadius
            End Get
            Set(ByVal Value As Boolean)
                bShowFrameMajorRadius = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether or not to display the frame minor radius dimension
        ''' </summary>
        Public Property ShowFrameMinorRadius() As Boolean
            Get
                Return bShowFrameMinorRadius
            End Get
            Set(ByVal Value As Boolean)
                bShowFrameMinorRadius = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the horizontal location of the width dimension
        ''' </summary>
        Public Property WidthLocation() As HorizontalDimensionLocations
            Get
                Return oWidthLocation
            End Get
            Set(ByVal Value As HorizontalDimensionLocations)
                If oWidthLocation <> Value Then oWidthLocation = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the vertical location of the height dimension
        ''' </summary>
        Public Property HeightLocation() As VerticalDimensionLocations
            Get
                Return oHeightLocation
            End Get
            Set(ByVal Value As VerticalDimensionLocations)
                If oHeightLocation <> Value Then oHeightLocation = Value
            End Set
        End Property

        Public Property WidthFacingDirection As DimensionFacingDirections
            Get
                Return m_oWidthFacingDirection
            End Get
            Set(value As DimensionFacingDirections)
                If m_oWidthFacingDirection <> value Then m_oWidthFacingDirection = value
            End Set
        End Property

        Public Property HeightFacingDirection As DimensionFacingDirections
            Get
                Return m_oHeightFacingDirection
            End Get
            Set(value As DimensionFacingDirections)
                If m_oHeightFacingDirection <> value Then m_oHeightFacingDirection = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Each getter creates its list on first use, so these properties never return Nothing. Setting
    ''' one to Nothing makes the next read return a fresh empty list. A list that is set is stored
    ''' by reference, so later changes made through it are shared.
    ''' </summary>
    Protected Class DetailDimensionSectionLines

        Private _horizontal As List(Of DrawDimensionClass)
        Private _vertical As List(Of DrawDimensionClass)
        Private _tdlHorizontal As List(Of DrawDimensionClass)
        Private _tdlVertical As List(Of DrawDimensionClass)

        Public Property Horizontals As List(Of DrawDimensionClass)
            Get
                If _horizontal Is Nothing Then _horizontal = New List(Of DrawDimensionClass)
                Return _horizontal
            End Get
            Set(value As List(Of DrawDimensionClass))
                _horizontal = value
            End Set
        End Property

        Public Property Verticals As List(Of DrawDimensionClass)
            Get
                If _vertical Is Nothing Then _vertical = New List(Of DrawDimensionClass)
                Return _vertical
            End Get
            Set(value As List(Of DrawDimensionClass))
                _vertical = value
            End Set
        End Property

        Public Property TdlHorizontals As List(Of DrawDimensionClass)
            Get
                If _tdlHorizontal Is Nothing Then _tdlHorizontal = New List(Of DrawDimensionClass)
                Return _tdlHorizontal
            End Get
            Set(value As List(Of DrawDimensionClass))
                _tdlHorizontal = value
            End Set
        End Property

        Public Property TdlVerticals As List(Of DrawDimensionClass)
            Get
                If _tdlVertical Is Nothing Then _tdlVertical = New List(Of DrawDimensionClass)
                Return _tdlVertical
            End Get
            Set(value As List(Of DrawDimensionClass))
                _tdlVertical = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The constructor leaves every string as "" and both collections empty but present.
    ''' DetectionComponent stays Nothing until set, and CrossSectionDetailLocationComparer needs it
    ''' to be set.
    ''' </summary>
    Public Class CrossSectionDetail

        Private sID As String
        Private sDetailNameCode As String
        Private sDetailTypeCode As String
        Private oDetectionComponent As IComponent
        Private oAssociatedSubUnits As SubUnitList
        Private oAssociatedSubUnitTypes As List(Of SubUnitTypes)

        Public Sub New()
            sID = ""
            sDetailNameCode = ""
            sDetailTypeCode = ""
            oDetectionComponent = Nothing
            oAssociatedSubUnits = New SubUnitList()
            oAssociatedSubUnitTypes = New List(Of SubUnitTypes)()
        End Sub

        Public Property ID() As String
            Get
                Return sID
            End Get
            Set(ByVal Value As String)
                ' Because VB compares Nothing as equal to "", assigning Nothing to a value that is
                ' "" leaves it as "".
                If sID <> Value Then sID = Value
            End Set
        End Property

        Public Property DetailNameCode() As String
            Get
                Return sDetailNameCode
            End Get
            Set(ByVal Value As String)
                If sDetailNameCode <> Value Then sDetailNameCode = Value
            End Set
        End Property

        Public Property DetailTypeCode() As String
            Get
                Return sDetailTypeCode
            End Get
            Set(ByVal Value As String)
                If sDetailTypeCode <> Value Then sDetailTypeCode = Value
            End Set
        End Property

        Public Property DetectionComponent() As IComponent
            Get
                Return oDetectionComponent
            End Get
            Set(ByVal Value As IComponent)
                ' IsNot compares references, so an equal but distinct component instance still
                ' replaces the stored one.
                If oDetectionComponent IsNot Value Then oDetectionComponent = Value
            End Set
        End Property

        ''' <summary>
        ''' The property is read-only, but the list it returns can still be changed. Callers fill it
        ''' in place rather than replacing it.
        ''' </summary>
        Public ReadOnly Property AssociatedSubUnits() As SubUnitList
            Get
                Return oAssociatedSubUnits
            End Get
        End Property

        Public ReadOnly Property AssociatedSubUnitTypes() As List(Of SubUnitTypes)
            Get
                Return oAssociatedSubUnitTypes
            End Get
        End Property

    End Class

    ''' <summary>
    ''' This comparer orders details by the EndPoint of their DetectionComponent, first by Y and
    ''' then by X, both ascending. Details that are Nothing sort after all others.
    ''' </summary>
    Private Class CrossSectionDetailLocationComparer : Implements IComparer(Of CrossSectionDetail)

        Public Function Compare(ByVal x As CrossSectionDetail, ByVal y As CrossSectionDetail) As Integer Implements IComparer(Of CrossSectionDetail).Compare
            Dim result As Integer
            If x Is Nothing Then
                If y Is Nothing Then
                    result = 0
                Else
                    ' x Nothing and y present returns 1, which places Nothing after y. Swapped,
                    ' the result is -1, and the two branches stay consistent.
                    result = 1
                End If
            ElseIf y Is Nothing Then
                result = -1
            Else
                ' This throws NullReferenceException if either detail has no DetectionComponent.
                ' For example, EndPoints (5, 10) and (2, 12) order as (5, 10) first because 10 <
                ' 12. If Y is equal at 10, then (2, 10) comes before (5, 10).
                result = x.DetectionComponent.EndPoint.Y.CompareTo(y.DetectionComponent.EndPoint.Y)
                If result = 0 Then
                    result = x.DetectionComponent.EndPoint.X.CompareTo(y.DetectionComponent.EndPoint.X)
                End If
            End If
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Window and DrawingInfo are fixed at construction and cannot be replaced afterwards.
    ''' </summary>
    Protected Class CustomWindowDrawingFunctionParam

        Protected m_oWindow As AWindow
        Protected m_oDrawingInfo As DrawingInformation

        Public Sub New(ByVal SourceWindow As AWindow, ByVal DrawingInfo As DrawingInformation)
            m_oWindow = SourceWindow
            m_oDrawingInfo = DrawingInfo
        End Sub

        Public ReadOnly Property Window() As AWindow
            Get
                Return m_oWindow
            End Get
        End Property

        Public ReadOnly Property DrawingInfo() As DrawingInformation
            Get
                Return m_oDrawingInfo
            End Get
        End Property

    End Class

    ''' <summary>
    ''' This class and the three below add no members to the base class. They differ only by type.
    ''' </summary>
    Protected Class CustomGetParametricNameConditionParam : Inherits CustomWindowDrawingFunctionParam
        Public Sub New(ByVal SourceWindow As AWindow, ByVal DrawingInfo As DrawingInformation)
            MyBase.New(SourceWindow, DrawingInfo)
        End Sub
    End Class

    Protected Class CustomGetParametricNameValueParam : Inherits CustomWindowDrawingFunctionParam
        Public Sub New(ByVal SourceWindow As AWindow, ByVal DrawingInfo As DrawingInformation)
            MyBase.New(SourceWindow, DrawingInfo)
        End Sub
    End Class

    Protected Class CustomGetParametersConditionParam : Inherits CustomWindowDrawingFunctionParam
        Public Sub New(ByVal SourceWindow As AWindow, ByVal DrawingInfo As DrawingInformation)
            MyBase.New(SourceWindow, DrawingInfo)
        End Sub
    End Class

    ' The condition that GetDetailDrawings' custom hook (CustomCondition) takes; declared nowhere, written as its siblings.
    Protected Class CustomGetDetailDrawingsConditionParam : Inherits CustomWindowDrawingFunctionParam
        Public Sub New(ByVal SourceWindow As AWindow, ByVal DrawingInfo As DrawingInformation)
            MyBase.New(SourceWindow, DrawingInfo)
        End Sub
    End Class

    Protected Class CustomGetParametersValueParam : Inherits CustomWindowDrawingFunctionParam
        Public Sub New(ByVal SourceWindow As AWindow, ByVal DrawingInfo As DrawingInformation)
            MyBase.New(SourceWindow, DrawingInfo)
        End Sub
    End Class

    ''' <summary>
    ''' The start values are the identities for Merge. MaxValue loses any Min, MinValue loses any
    ''' Max, and 0 adds nothing, so merging into a new instance copies the source exactly.
    ''' </summary>
    Private Class CornerUnitOverallDimensionLineDetails

        Public Side1StartX As Single
        Public Side2EndX As Single
        Public Side1Width As Single
        Public Side2Width As Single

        Public Sub New()
            ' If nothing is ever merged, Side1StartX stays Single.MaxValue and Side2EndX stays
            ' Single.MinValue, not 0.
            Side1StartX = Single.MaxValue
            Side2EndX = Single.MinValue
            Side1Width = 0
            Side2Width = 0
        End Sub

        ''' <summary>
        ''' The start is the smallest of the two, the end the largest, and the widths add up. For
        ''' example, merging StartX 10 and width 20 into StartX 4 and width 15 gives StartX 4 and
        ''' width 35.
        ''' </summary>
        Public Sub Merge(ByVal SourceDetails As CornerUnitOverallDimensionLineDetails)
            Side1StartX = Math.Min(Side1StartX, SourceDetails.Side1StartX)
            Side1Width += SourceDetails.Side1Width
            Side2EndX = Math.Max(Side2EndX, SourceDetails.Side2EndX)
            Side2Width += SourceDetails.Side2Width
        End Sub

    End Class

#End Region

#Region "AutoDimensioning classes"

    ''' <summary>
    ''' Class to encapsulate a dimension to be drawn
    ''' </summary>
    Public Structure DrawDimension

        ''' <summary>Distance in inches of the dimension.</summary>
        ''' <remarks>If set to 0, will calculate the distance based on the start and end point of the dimension.</remarks>
        Public Distance As Single

        ''' <summary>String to display on the dimension.</summary>
        ''' <remarks>If set to 0, will calculate the the display based on the distance of the dimension.</remarks>
        Public Display As String

        ''' <summary>
        ''' Starting X location of the dimension.
        ''' </summary>
        ''' <remarks>Must be set if the distance is not a non-zero value.</remarks>
        Public StartX As Single

        ''' <summary>
        ''' Starting Y location of the dimension.
        ''' </summary>
        ''' <remarks>Must be set if the distance is not a non-zero value.</remarks>
        Public StartY As Single

        ''' <summary>
        ''' Ending X location of the dimension.
        ''' </summary>
        ''' <remarks>Must be set if the distance is not a non-zero value.</remarks>
        Public EndX As Single

        ''' <summary>
        ''' Ending Y location of the dimension.
        ''' </summary>
        ''' <remarks>Must be set if the distance is not a non-zero value.</remarks>
        Public EndY As Single

        ''' <summary>Set to 0 to not create the invisible box.  
        ''' Any other value will cause an invisible box with the same height to be drawn (or resolution for a frame).</summary>
        ''' <remarks>If there is a value set here, BoxHeight must also be set</remarks>
        Public BoxWidth As Single

        ''' <summary>Set to 0 to not create the invisible box.  
        ''' Any other value will cause an invisible box with that height (or resolution for a frame).</summary>
        ''' <remarks>If there is a value set here, BoxWidth must also be set</remarks>
        Public BoxHeight As Single

        ''' <summary>Layer the dimension is to be places on.  If set to nothing it will default to "MAJOR".</summary>
        Public DimensionLayer As String
    End Structure

#End Region

End Class
