' Defines two parametric drawing classes for stile and rail doors: an abstract base for panel-like
' items that can be pinned at a stored vertical offset, and a door system that owns doors and
' continuous intermediate rails. The door system's Recalculate sizes each continuous rail from a
' bounding box built over its doors and spreads unpinned rails evenly between pinned neighbours.
' It then copies the part of each rail that crosses a slab's opening into that opening's
' intermediate rail items. Per-rail exclusion lists decide which slabs a rail reaches, and both
' classes store their extra state through the base XML serialization hooks.
Imports System.Drawing
Imports System.Globalization
Imports WeltaRia.CommonLibrary
Imports System.Xml
Imports WindowClassLibrary

''' <summary>
''' Abstract base for items placed inside a stile and rail container, adding an optional pinned
''' vertical offset (Position with FixedPosition) on top of the container behaviour.
''' </summary>
Public MustInherit Class AStileAndRailPanelParametric
    Inherits AContainerParametric

#Region "Enums"

    ''' <summary>
    ''' Values are explicit, so they stay stable if members are reordered or the enum is cast to and
    ''' from integers.
    ''' </summary>
    Public Enum StileAndRailPanelTypes
        NotSpecified = 0
        ConfigurationPanel = 1
        GlassPanel = 2
        WoodPanel = 3
        SpecialConfigurationPanel = 4
        IntermediateRail = 5
        IntermediateStile = 6
    End Enum
#End Region

    ''' <summary>
    ''' Puts every derived panel on the same drawing layer and order, and installs the standard
    ''' panel calculation specification through the shadowed property, which stores it in the base
    ''' slot.
    ''' </summary>
    Public Sub New()

        DrawingSettings.LayerName = "S&R Panel Type"
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100

        CalculationSpecifications = New StandardStileAndRailPanelCalculationSpecification(Me)


    End Sub

#Region "Properties"
    ''' <summary>
    ''' Reports NotSpecified unless a derived class overrides it to name its concrete kind.
    ''' </summary>
    Public Overridable ReadOnly Property StileAndRailPanelType As StileAndRailPanelTypes
        Get
            Return StileAndRailPanelTypes.NotSpecified
        End Get
    End Property

    Private _fixedPosition As Boolean = False
    ''' <summary>
    ''' When True, owners such as the door system take the item's vertical location from Position
    ''' instead of computing it.
    ''' </summary>
    Public Property FixedPosition As Boolean
        Get
            Return _fixedPosition
        End Get
        Set(value As Boolean)
            _fixedPosition = value
            OnPropertyChanged("FixedPosition")
        End Set
    End Property

    Private _position As Double
    ''' <summary>
    ''' Vertical offset of the item from a reference origin. The door system measures it from its
    ''' window set's StartY, and the loader below measures it from the parent's StartY.
    ''' </summary>
    Public Property Position As Double
        Get
            Return _position
        End Get
        Set(value As Double)
            _position = value
            OnPropertyChanged("Position")
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Lets the base recalculate geometry first, so the adorners are rebuilt against the final
    ''' position and size.
    ''' </summary>
    Public Overrides Sub Recalculate(RecalculationSource As AAdvacnedDrawingParametric, LastRecalculationSource As AAdvacnedDrawingParametric,
                                     RecalculationDirection As RecalculationDirections)

        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        RecalculateAdorners()

    End Sub


    ''' <summary>
    ''' Copies the backing fields directly, so no PropertyChanged notifications fire for Position or
    ''' FixedPosition during a copy. A source of another type only gets the base copy.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(SourceObject As AAdvacnedDrawingParametric)

        MyBase.CopyFromExisting(SourceObject)

        Dim oTypedSource As AStileAndRailPanelParametric = TryCast(SourceObject, AStileAndRailPanelParametric)

        If Not oTypedSource Is Nothing Then

            _position = oTypedSource._position
            _fixedPosition = oTypedSource._fixedPosition


        End If

    End Sub

#Region " Calculation Specifications "


    ''' <summary>
    ''' Narrows the base specification to the stile and rail type. The getter throws
    ''' InvalidCastException if the base slot holds a specification of some other type.
    ''' </summary>
    Public Shadows Property CalculationSpecifications As AStileAndRailPanelCalculationSpecification
        Get
            Return DirectCast(MyBase.CalculationSpecifications, AStileAndRailPanelCalculationSpecification)
        End Get
        Set(value As AStileAndRailPanelCalculationSpecification)
            MyBase.CalculationSpecifications = value
        End Set
    End Property


#End Region

#End Region

    ''' <summary>
    ''' Writes only non-default values: a zero Position and a False FixedPosition are omitted.
    ''' Position uses the invariant culture, so the decimal separator does not depend on the machine
    ''' locale.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(Writer As System.Xml.XmlWriter, ForStandard As Boolean, ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        If _position <> 0 Then
            Writer.WriteStartElement("Position")
            Writer.WriteAttributeString(MyBase.SerializationAttributeValue, _position.ToString(CultureInfo.InvariantCulture))
            Writer.WriteEndElement()
        End If

        If _fixedPosition Then
            Writer.WriteStartElement("FixedPosition")
            ' Boolean.ToString yields "True", which Boolean.Parse in the loader accepts back.
            Writer.WriteAttributeString(MyBase.SerializationAttributeValue, _fixedPosition.ToString())
            Writer.WriteEndElement()
        End If

    End Sub

    ''' <summary>
    ''' Handles the two elements written above and passes any other node to the base loader, joining
    ''' its log text. An empty value leaves the field unchanged, and a malformed number or boolean
    ''' makes Parse throw.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(SourceNode As System.Xml.XmlNode, FoundStandardValue As String, CheckPKUpdate As Boolean) As String
        Dim sCurrentLog As String = ""

        Select Case SourceNode.Name
            Case "Position"
                If FoundStandardValue.Length > 0 Then
                    _position = Double.Parse(FoundStandardValue, CultureInfo.InvariantCulture)
                End If
            Case "FixedPosition"

                If FoundStandardValue.Length > 0 Then
                    _fixedPosition = Boolean.Parse(FoundStandardValue)

                    ' A pinned item saved with a zero Position has no Position element, so the
                    ' offset is rebuilt from geometry. For example, StartY 850 under a parent at
                    ' StartY 800 gives Position 50. This only works if Position, when present, was
                    ' read before this element, which matches the write order.
                    If _fixedPosition AndAlso _position = 0 AndAlso Not ParentParametric Is Nothing Then
                        _position = StartY - ParentParametric.StartY
                    End If

                End If
            Case Else
                sCurrentLog &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return sCurrentLog

    End Function

End Class

''' <summary>
''' Holds the doors of one system and the continuous rails that run across them. It recalculates
''' rail placement and pushes rail segments into each slab's opening configuration.
''' </summary>
Public Class StileAndRailDoorSystem
    Inherits AAdvacnedDrawingParametric

    ''' <summary>
    ''' Doors in insertion order; bounding boxes, drawing, serialization and child enumeration all
    ''' walk this list.
    ''' </summary>
    Private oDoors As List(Of StileAndRailDoor) = New List(Of StileAndRailDoor)
    ''' <summary>
    ''' Continuous rails. The positioning code in Recalculate reads list order as bottom to top when
    ''' it looks for pinned anchor rails.
    ''' </summary>
    Private oContinuousRails As List(Of SnRContinuousIntermediateRailParametric) = New List(Of SnRContinuousIntermediateRailParametric)

    ''' <summary>
    ''' For each continuous rail, the slabs it must not reach. A rail without an entry is linked to
    ''' no slab at all (see GetLinkedSlabs), so every add path creates an empty list.
    ''' </summary>
    Private oSlabExclusions As Dictionary(Of SnRContinuousIntermediateRailParametric, List(Of StileAndRailSlab)) =
        New Dictionary(Of SnRContinuousIntermediateRailParametric, List(Of StileAndRailSlab))

    Public Sub New()
        DrawingSettings.LayerName = "Door System"
        DrawingSettings.LayerDrawOrder = 100
        DrawingSettings.SelectionOrder = 100

    End Sub

    ''' <summary>
    ''' After disposal the lists are Nothing, so any later call that walks doors, rails or
    ''' exclusions fails with a null reference.
    ''' </summary>
    Public Overrides Sub Dispose()

        MyBase.Dispose()

        For Each oDoor As StileAndRailDoor In oDoors
            oDoor.Dispose()
        Next

        oDoors.Clear()
        oDoors = Nothing

        For Each oRail As SnRContinuousIntermediateRailParametric In oContinuousRails
            oRail.Dispose()
        Next

        oContinuousRails.Clear()
        oContinuousRails = Nothing

        oSlabExclusions.Clear()
        oSlabExclusions = Nothing

    End Sub

    ''' <summary>
    ''' The copy holds the same door and rail instances, and the same exclusion list objects, as the
    ''' source rather than clones of them. The lists are cleared first, so earlier contents are
    ''' replaced, not merged.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)

        Dim oTypedSource As StileAndRailDoorSystem = TryCast(SourceObject, StileAndRailDoorSystem)

        If Not oTypedSource Is Nothing Then

            oDoors.Clear()

            For Each oDoor As StileAndRailDoor In oTypedSource.Doors
                oDoors.Add(oDoor)
            Next

            oContinuousRails.Clear()

            For Each oRail As SnRContinuousIntermediateRailParametric In oTypedSource.ContinuousRails
                oContinuousRails.Add(oRail)
            Next

            oSlabExclusions.Clear()

            For Each oExclusionEntry As KeyValuePair(Of SnRContinuousIntermediateRailParametric, List(Of StileAndRailSlab)) In oTypedSource.SlabExclusions
                oSlabExclusions.Add(oExclusionEntry.Key, oExclusionEntry.Value)
            Next
        End If
    End Sub

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New StileAndRailDoorSystem
    End Function

    ''' <summary>
    ''' Returns a snapshot array, so callers cannot add or remove doors through it. AddDoor and
    ''' ClearDoors are the way to change the list.
    ''' </summary>
    Public ReadOnly Property Doors As StileAndRailDoor()
        Get
            Return oDoors.ToArray
        End Get
    End Property

    Public ReadOnly Property ContinuousRails As SnRContinuousIntermediateRailParametric()
        Get
            Return oContinuousRails.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Unlike Doors, this returns the live dictionary, so callers edit exclusions in place.
    ''' </summary>
    Public ReadOnly Property SlabExclusions As Dictionary(Of SnRContinuousIntermediateRailParametric, List(Of StileAndRailSlab))
        Get
            Return oSlabExclusions
        End Get
    End Property

    ''' <summary>
    ''' Sets the back-reference so the door can reach its system.
    ''' </summary>
    Public Sub AddDoor(NewDoor As StileAndRailDoor)
        oDoors.Add(NewDoor)
        NewDoor.ParentDoorSystem = Me

    End Sub

    ''' <summary>
    ''' Registers an empty exclusion list, which links the rail to every slab. Adding the same rail
    ''' twice makes Dictionary.Add throw before the back-reference is set.
    ''' </summary>
    Public Sub AddContinuousRail(NewRail As SnRContinuousIntermediateRailParametric)
        oContinuousRails.Add(NewRail)
        oSlabExclusions.Add(NewRail, New List(Of StileAndRailSlab))

        NewRail.ParentDoorSystem = Me

    End Sub

    ''' <summary>
    ''' Only empties the list; the removed doors are neither disposed nor detached from
    ''' ParentDoorSystem.
    ''' </summary>
    Public Sub ClearDoors()
        oDoors.Clear()
    End Sub

    ''' <summary>
    ''' Unlinks every slab intermediate rail that Recalculate tied to a continuous rail before
    ''' dropping the rails, so those items no longer point at a removed rail. Exclusions are cleared
    ''' with the rails.
    ''' </summary>
    Public Sub ClearContinuousRails()
        For Each oRail In oContinuousRails
            If Not IsNothing(oRail.InheratingIntermediateRails) Then
                For Each oInheratingRail In oRail.InheratingIntermediateRails
                    oInheratingRail.InheritedContinuousRail = Nothing
                    oInheratingRail.IsInheritedFromContinuousRail = False
                Next
            End If
        Next
        oContinuousRails.Clear()
        oSlabExclusions.Clear()
    End Sub

    ''' <summary>
    ''' Builds the span a continuous rail may cover. The horizontal option picks door edges or the
    ''' outer edges of openings; the vertical option picks door edges or the tightest opening range.
    ''' The result is returned as a RectangleF, so values narrow from Double to Single.
    ''' </summary>
    Public Function GetBoundingRectangle(SourceVerticalBoundsOption As StileAndRailContinuousRailCalculationSpecifications.RailVerticalBoundsOptions,
                                         SourceHorizontalBoundsOption As StileAndRailContinuousRailCalculationSpecifications.RailHorizontalBoundsOptions) As RectangleF

        Dim dMinX As Double = Double.MaxValue
        Dim dMinY As Double = Double.MaxValue
        Dim dMaxX As Double = Double.MinValue
        Dim dMaxY As Double = Double.MinValue

        Select Case SourceHorizontalBoundsOption
            Case StileAndRailContinuousRailCalculationSpecifications.RailHorizontalBoundsOptions.EdgeOfFrame
                ' Outer edges of all doors: smallest StartX and largest StartX plus Width. Strict
                ' comparisons keep the first door on ties.
                For Each oDoor As StileAndRailDoor In oDoors
                    If oDoor.StartX() < dMinX Then
                        dMinX = oDoor.StartX()
                    End If

                    If oDoor.StartX() + oDoor.Width > dMaxX Then
                        dMaxX = oDoor.StartX() + oDoor.Width()
                    End If
                Next
            ' First finds the leftmost door (smallest StartX) and the rightmost door (largest
            ' right edge), then discards those extremes and measures only the openings of those
            ' two doors.
            Case StileAndRailContinuousRailCalculationSpecifications.RailHorizontalBoundsOptions.EdgeOfOuterOpenings
                Dim oLeftmostDoor As StileAndRailDoor = Nothing
                Dim oRightmostDoor As StileAndRailDoor = Nothing

                For Each oDoor As StileAndRailDoor In oDoors
                    If oDoor.StartX() < dMinX Then
                        dMinX = oDoor.StartX()
                        oLeftmostDoor = oDoor
                    End If

                    If oDoor.StartX() + oDoor.Width > dMaxX Then
                        dMaxX = oDoor.StartX() + oDoor.Width()
                        oRightmostDoor = oDoor
                    End If
                Next

                dMinX = Double.MaxValue
                dMaxX = Double.MinValue

                ' If no door was found, both X values stay at their sentinels. Slabs without an
                ' opening configuration are skipped.
                If Not IsNothing(oLeftmostDoor) And Not IsNothing(oRightmostDoor) Then
                    For Each oSlab As StileAndRailSlab In oLeftmostDoor.Slabs
                        If Not IsNothing(oSlab.OpeningConfiguration) Then
                            If oSlab.OpeningConfiguration.StartX() < dMinX Then
                                dMinX = oSlab.OpeningConfiguration.StartX
                            End If
                        End If
                    Next

                    For Each oSlab As StileAndRailSlab In oRightmostDoor.Slabs
                        If Not IsNothing(oSlab.OpeningConfiguration) Then
                            If oSlab.OpeningConfiguration.StartX + oSlab.OpeningConfiguration.Width > dMaxX Then
                                dMaxX = oSlab.OpeningConfiguration.StartX + oSlab.OpeningConfiguration.Width()
                            End If
                        End If
                    Next
                End If
            Case Else
                'Do nothing, shouldn't be possible.

        End Select

        Select Case SourceVerticalBoundsOption
            ' Lowest door bottom and highest door top across all doors.
            Case StileAndRailContinuousRailCalculationSpecifications.RailVerticalBoundsOptions.EdgeOfFrame
                For Each oDoor As StileAndRailDoor In oDoors
                    If oDoor.StartY() < dMinY Then
                        dMinY = oDoor.StartY()
                    End If

                    If oDoor.StartY() + oDoor.Height() > dMaxY Then
                        dMaxY = oDoor.StartY() + oDoor.Height()
                    End If
                Next
            ' Finds the lowest door and the door with the highest top, then narrows: the bottom
            ' becomes the highest opening StartY in the lowest door, and the top becomes the
            ' lowest opening top in the highest door. For example, openings starting at 10 and 12
            ' in the lowest door give a bottom of 12.
            Case StileAndRailContinuousRailCalculationSpecifications.RailVerticalBoundsOptions.MinimumOpeningBounds
                Dim oAdornedDoor As StileAndRailDoor = Nothing
                Dim oLowestDoor As StileAndRailDoor = Nothing

                For Each oDoor As StileAndRailDoor In oDoors
                    If oDoor.StartY() < dMinY Then
                        dMinY = oDoor.StartY()
                        oLowestDoor = oDoor
                    End If

                    If oDoor.StartY() + oDoor.Height() > dMaxY Then
                        dMaxY = oDoor.StartY() + oDoor.Height()
                        oAdornedDoor = oDoor
                    End If
                Next

                ' Sentinels are flipped compared with the loop above because this pass keeps the
                ' maximum bottom and the minimum top.
                dMinY = Double.MinValue
                dMaxY = Double.MaxValue

                If Not IsNothing(oAdornedDoor) And Not IsNothing(oLowestDoor) Then
                    For Each oSlab As StileAndRailSlab In oLowestDoor.Slabs
                        If Not IsNothing(oSlab.OpeningConfiguration) Then
                            If oSlab.OpeningConfiguration.StartY > dMinY Then
                                dMinY = oSlab.OpeningConfiguration.StartY()
                            End If
                        End If
                    Next

                    For Each oSlab As StileAndRailSlab In oAdornedDoor.Slabs
                        If Not IsNothing(oSlab.OpeningConfiguration) Then
                            If oSlab.OpeningConfiguration.StartY + oSlab.OpeningConfiguration.Height < dMaxY Then
                                dMaxY = oSlab.OpeningConfiguration.StartY + oSlab.OpeningConfiguration.Height()
                            End If
                        End If
                    Next
                End If
            Case Else
                'Do nothing, shouldn't be possible.

        End Select

        ' Passes dMaxY as Top and dMinY as Bottom, so Top holds the higher Y value and Height
        ' comes out negative. Recalculate depends on this, reading Bottom as the lower basis and
        ' Top as the upper target.
        Return System.Drawing.RectangleF.FromLTRB(dMinX, dMaxY, dMaxX, dMinY)
    End Function

    ''' <summary>
    ''' Smallest sill rail top (StartY plus Height) over every slab of every door. Returns
    ''' Double.MaxValue when no slab has a sill rail.
    ''' </summary>
    Public Function GetLowestCurvedBound() As Double
        Dim dLowestBound As Double = Double.MaxValue

        For Each oDoor As StileAndRailDoor In Doors
            For Each oSlab As StileAndRailSlab In oDoor.Slabs
                If Not IsNothing(oSlab.SillRail) Then
                    If (oSlab.SillRail.StartY + oSlab.SillRail.Height) < dLowestBound Then
                        dLowestBound = (oSlab.SillRail.StartY + oSlab.SillRail.Height)
                    End If
                End If
            Next
        Next

        Return dLowestBound

    End Function

    ''' <summary>
    ''' Largest head rail StartY over every slab. Returns Double.MinValue when no slab has a head
    ''' rail.
    ''' </summary>
    Public Function GetHighestCurvedBound() As Double
        Dim dHighestBound As Double = Double.MinValue

        For Each oDoor As StileAndRailDoor In Doors
            For Each oSlab As StileAndRailSlab In oDoor.Slabs
                If Not IsNothing(oSlab.HeadRail) Then
                    If (oSlab.HeadRail.StartY) > dHighestBound Then
                        dHighestBound = (oSlab.HeadRail.StartY)
                    End If
                End If
            Next
        Next

        Return dHighestBound

    End Function

    ''' <summary>
    ''' Slabs a continuous rail reaches: every slab of every door, in door then slab order, except
    ''' those in the rail's exclusion list. A rail with no exclusion entry gets an empty array.
    ''' </summary>
    Public Function GetLinkedSlabs(SourceRail As SnRContinuousIntermediateRailParametric) As StileAndRailSlab()

        Dim oFoundSlabs As List(Of StileAndRailSlab) = New List(Of StileAndRailSlab)

        If SlabExclusions.ContainsKey(SourceRail) Then
            For Each oDoor As StileAndRailDoor In oDoors
                For Each oSlab As StileAndRailSlab In oDoor.Slabs
                    If Not SlabExclusions.Item(SourceRail).Contains(oSlab) Then
                        oFoundSlabs.Add(oSlab)
                    End If
                Next
            Next
        End If

        Return oFoundSlabs.ToArray

    End Function

    Public Overrides ReadOnly Property Type As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRDoorSystem
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType As WeltaRia.SubUnitTypes
        Get
            Return SubUnitTypes.Panel
        End Get
    End Property

    ''' <summary>
    ''' Works in three stages: pin fixed rails, then size and space every rail, then copy rail
    ''' segments into the intermediate items of each affected slab opening before raising the
    ''' recalculated event.
    ''' </summary>
    Public Overrides Sub Recalculate(RecalculationSource As AAdvacnedDrawingParametric, LastRecalculationSource As AAdvacnedDrawingParametric,
                                     RecalculationDirection As RecalculationDirections)

        If HistoryEnabled Then
            AddPkLogEntry(CreatePkLogEntry(Me.GetType.Name.ToString, ReportSubUnitInfo, "Recalculate"))
        End If

        ' Rail Position values are measured from the window set's StartY. Without a window set the
        ' offset is 0, so Position equals StartY.
        Dim dWindowSetStartY As Double = 0

        If Not IsNothing(AssignedWindow) Then
            If Not IsNothing(AssignedWindow.ParentWindowset) Then
                dWindowSetStartY = AssignedWindow.ParentWindowset.StartY
            End If
        End If

        ' Pinned rails are placed before the main loop so that anchor searches below read their
        ' final StartY.
        For Each oContinuousRail As SnRContinuousIntermediateRailParametric In oContinuousRails
            If oContinuousRail.FixedPosition Then
                oContinuousRail.StartY = oContinuousRail.Position + dWindowSetStartY
            End If
        Next

        'Calculate the Positions of the Continuous Rails:
        Dim dRailBasisY As Double
        Dim dRailTargetY As Double
        Dim iLowerAnchorIndex As Integer = -1
        Dim iUpperAnchorIndex As Integer = oContinuousRails.Count
        Dim iSpacesBetweenAnchors As Integer = 0
        Dim dSpacingBetweenRails As Double = 0
        Dim dAverageRailSize As Double

        ' Each rail spans its bounding box horizontally. An unpinned rail is placed vertically
        ' between the nearest pinned rail below and above it in list order, falling back to the
        ' box's Bottom and Top.
        For iRailIndex As Integer = 0 To oContinuousRails.Count - 1 Step 1

            Dim oRail As SnRContinuousIntermediateRailParametric = oContinuousRails(iRailIndex)

            Dim oRailBounds As RectangleF = GetBoundingRectangle(oRail.CalculationSpecifications.RailVerticalBoundsOption,
                                                                 oRail.CalculationSpecifications.RailHorizontalBoundsOption)

            oRail.StartX = oRailBounds.Left
            oRail.Width = oRailBounds.Right - oRailBounds.Left

            If Not oRail.FixedPosition Then
                dRailBasisY = oRailBounds.Bottom
                dRailTargetY = oRailBounds.Top

                iLowerAnchorIndex = -1
                iUpperAnchorIndex = oContinuousRails.Count
                iSpacesBetweenAnchors = 0
                dSpacingBetweenRails = 0

                ' Half the first rail's height, or half its face dimension when height is 0, is
                ' used as the half-thickness for every rail in the spacing sum.
                If oContinuousRails(0).Height > 0 Then
                    dAverageRailSize = oContinuousRails(0).Height / 2
                Else
                    dAverageRailSize = oContinuousRails(0).FaceDimension / 2
                End If

                ' Searches downward in the list for the nearest pinned rail; its top (StartY plus
                ' Height) becomes the basis. Without one, the index stays -1 and the basis stays
                ' the box bottom.
                For iLowAnchorIndex As Integer = iRailIndex To 0 Step -1
                    If oContinuousRails(iLowAnchorIndex).FixedPosition Then
                        iLowerAnchorIndex = iLowAnchorIndex
                        dRailBasisY = oContinuousRails(iLowAnchorIndex).StartY + oContinuousRails(iLowAnchorIndex).Height
                        Exit For
                    End If
                Next

                ' Searches upward for the nearest pinned rail; its StartY becomes the target.
                ' Without one, the index stays Count and the target stays the box top.
                For iHighAnchorIndex As Integer = iRailIndex To oContinuousRails.Count - 1 Step 1
                    If oContinuousRails(iHighAnchorIndex).FixedPosition Then
                        iUpperAnchorIndex = iHighAnchorIndex
                        dRailTargetY = oContinuousRails(iHighAnchorIndex).StartY
                        Exit For
                    End If
                Next

                ' Counts the rails strictly between the anchors and divides the padded span into
                ' that count plus one gaps. For example, three unpinned rails of height 2 with a
                ' basis of 0 and a target of 120 give 3 spaces and a spacing of (121 - (-1)) / 4 =
                ' 30.5.
                iSpacesBetweenAnchors = iUpperAnchorIndex - (iLowerAnchorIndex + 1)
                dSpacingBetweenRails = ((dRailTargetY + dAverageRailSize) - (dRailBasisY - dAverageRailSize)) / (iSpacesBetweenAnchors + 1)

                ' Centres the rail on its gap mark. Continuing the example, rail 0 gets StartY -1
                ' + 30.5 - 1 = 28.5, rail 1 gets 59, and rail 2 gets 89.5.
                If oRail.Height > 0 Then
                    oRail.StartY = (dRailBasisY - dAverageRailSize) + ((dSpacingBetweenRails * (iRailIndex - iLowerAnchorIndex)) - oRail.Height / 2)
                Else
                    oRail.StartY = (dRailBasisY - dAverageRailSize) + (dSpacingBetweenRails * (iRailIndex - iLowerAnchorIndex)) - oRail.FaceDimension / 2

                End If

                ' Stores the computed location back as an offset, so Position stays consistent
                ' with StartY for unpinned rails too.
                oRail.Position = oRail.StartY - dWindowSetStartY

            End If

            ' Passes Me as the last source with the FromParent direction, so the rail recalculates
            ' as a child of this system.
            oRail.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

        Next

        ' Each slab collects every continuous rail linked to it, in the order of oContinuousRails,
        ' so the rails that cross its opening fill the intermediate items below in that order.
        Dim oRailSlabDictionary As Dictionary(Of StileAndRailSlab, List(Of SnRContinuousIntermediateRailParametric)) = New Dictionary(Of StileAndRailSlab, List(Of SnRContinuousIntermediateRailParametric))


        For iRailIndex As Integer = 0 To oContinuousRails.Count - 1 Step 1
            For Each oSlab As StileAndRailSlab In GetLinkedSlabs(oContinuousRails(iRailIndex))
                If Not oRailSlabDictionary.ContainsKey(oSlab) Then
                    oRailSlabDictionary.Add(oSlab, New List(Of SnRContinuousIntermediateRailParametric))
                End If
                oRailSlabDictionary.Item(oSlab).Add(oContinuousRails(iRailIndex))
            Next
        Next

        ' Slabs without an opening configuration are skipped; any other opening is switched to row
        ' layout so its intermediate items are rails.
        For Each kvControlledSlab As KeyValuePair(Of StileAndRailSlab, List(Of SnRContinuousIntermediateRailParametric)) In oRailSlabDictionary
            If IsNothing(kvControlledSlab.Key.OpeningConfiguration) Then
                Continue For
            End If

            If kvControlledSlab.Key.OpeningConfiguration.SnRConfigurationType <> SnRConfigurationPanelParametric.SnRConfigurationTypes.ByRow Then
                kvControlledSlab.Key.OpeningConfiguration.SnRConfigurationType = SnRConfigurationPanelParametric.SnRConfigurationTypes.ByRow
                ' Reset to zero before the real count is set below, whenever the layout was
                ' changed to ByRow.
                kvControlledSlab.Key.OpeningConfiguration.IntermediateItemCount = 0
            End If

            ' Starts with one item per linked rail and lowers the count for each rail that misses
            ' the opening. Hits fill items from index 0 upward, so the used items are packed
            ' first. For example, three rails with the middle one missing fill items 0 and 1 and
            ' leave a count of 2.
            kvControlledSlab.Key.OpeningConfiguration.IntermediateItemCount = kvControlledSlab.Value.Count
            Dim iItemIndex As Integer = 0
            For iRailIndex As Integer = 0 To kvControlledSlab.Value.Count - 1 Step 1
                Dim oIntersect As AAdvacnedDrawingParametric = kvControlledSlab.Key.OpeningConfiguration.GetIntersectionObject(kvControlledSlab.Value(iRailIndex))

                If Not IsNothing(oIntersect) Then
                    Dim oRail As SnRIntermediateRailParametric = kvControlledSlab.Key.OpeningConfiguration.IntermediateItems(iItemIndex)
                    iItemIndex += 1
                    ' The item takes the intersection's geometry and is then pinned at its offset
                    ' from the opening's StartY, so the opening's own recalculation keeps it
                    ' there.
                    oRail.SimpleCopyFromExisting(oIntersect)

                    oRail.FixedPosition = True
                    oRail.Position = oRail.StartY - kvControlledSlab.Key.OpeningConfiguration.StartY
                    oRail.InheritedContinuousRail = kvControlledSlab.Value(iRailIndex)
                    oRail.IsInheritedFromContinuousRail = True

                    ' The back-link lets ClearContinuousRails unlink this item later.
                    kvControlledSlab.Value(iRailIndex).InheratingIntermediateRails.Add(oRail)

                    oRail.Recalculate()
                Else
                    kvControlledSlab.Key.OpeningConfiguration.IntermediateItemCount = kvControlledSlab.Key.OpeningConfiguration.IntermediateItemCount - 1
                End If
            Next

            ' Recalculates the opening only after all of its items are set, so it lays out with
            ' the final rail positions.
            kvControlledSlab.Key.OpeningConfiguration.Recalculate()
        Next

        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub


#Region " Rendering "

    ''' <summary>
    ''' Draws the doors' layers only, and only when child drawing is enabled; continuous rails add
    ''' no layers here.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oMyLayers As New System.Collections.ArrayList

        If DrawChildrenParametrics Then
            For Each oDoor As StileAndRailDoor In oDoors
                oMyLayers.AddRange(oDoor.DrawMeLayers(oALLayers))
            Next
        End If

        Return oMyLayers
    End Function

#End Region

#Region " Serialization "

    ''' <summary>
    ''' Rails are written before doors, each as its own raw XML fragment inside a wrapper element.
    ''' Slab exclusions are not written here.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(Writer As System.Xml.XmlWriter, ForStandard As Boolean, ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement("ContinuousRails")

        For Each oContinuousRail As SnRContinuousIntermediateRailParametric In oContinuousRails
            Writer.WriteRaw(oContinuousRail.GetSerialization(ForStandard, ForHashCode))
        Next

        Writer.WriteEndElement()

        Writer.WriteStartElement("Doors")

        For Each oDoor As StileAndRailDoor In oDoors
            Writer.WriteRaw(oDoor.GetSerialization(ForStandard, ForHashCode))
        Next

        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Loaded doors and rails are appended to the existing lists, which are not cleared. Each
    ''' child's parent is set before it loads, so its loader can reach this system.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(SourceNode As XmlNode, FoundStandardValue As String, CheckPKUpdate As Boolean) As String
        Dim sCurrentLog = ""

        Select Case SourceNode.Name
            Case "Doors"

                For Each oChildNode As XmlNode In SourceNode.ChildNodes
                    Dim oNewDoor As StileAndRailDoor = New StileAndRailDoor

                    oNewDoor.ParentDoorSystem = Me

                    sCurrentLog &= oNewDoor.LoadSerialization(oChildNode, CheckPKUpdate)

                    oDoors.Add(oNewDoor)
                Next
            Case "ContinuousRails"
                For Each oChildNode As XmlNode In SourceNode.ChildNodes
                    Dim oNewContinuousRail As SnRContinuousIntermediateRailParametric = New SnRContinuousIntermediateRailParametric

                    oNewContinuousRail.ParentDoorSystem = Me

                    sCurrentLog &= oNewContinuousRail.LoadSerialization(oChildNode, CheckPKUpdate)

                    ' Each loaded rail gets an empty exclusion list, as AddContinuousRail gives
                    ' it, so it reaches every slab until exclusions are added.
                    oSlabExclusions.Add(oNewContinuousRail, New List(Of StileAndRailSlab))

                    oContinuousRails.Add(oNewContinuousRail)
                Next

            Case Else
                sCurrentLog &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return sCurrentLog
    End Function

#End Region

    ''' <summary>
    ''' Returns the base children, then each door followed by its descendants when searching
    ''' recursively, then each continuous rail followed by its descendants in the same way.
    ''' </summary>
    Public Overrides Function GetChildADPs(SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oFoundChildADPs As List(Of AAdvacnedDrawingParametric) = New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        For Each oChildDoor As StileAndRailDoor In oDoors
            oFoundChildADPs.Add(oChildDoor)
            If SearchRecursively Then
                oFoundChildADPs.AddRange(oChildDoor.GetChildADPs(SearchRecursively))
            End If
        Next

        For Each oContinuousRail As SnRContinuousIntermediateRailParametric In oContinuousRails
            oFoundChildADPs.Add(oContinuousRail)
            If SearchRecursively Then
                oFoundChildADPs.AddRange(oContinuousRail.GetChildADPs(SearchRecursively))
            End If
        Next

        Return oFoundChildADPs.ToArray

    End Function

End Class
