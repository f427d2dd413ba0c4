' Builds a parametric shape from a DXF drawing and keeps its named connection and extension
' points, extra detail lines, reference lines and four corner points in step with the outline as
' it is rotated, moved or mirrored. LoadDXF sorts the drawing's layers by name into these sets and
' derives the size, reference lines and corners from the outline's bounds. Rotate, Translate and
' the two flips apply the same transform to every set and then recalculate the properties from the
' outline components. Loaded shapes can be shared through a cache dictionary keyed by file path,
' filled and read through CopyFromExisting.
Imports DorroTo.RenderControl

Public Class ELMParametric
    Inherits AELMParametric

#Region "Properties"
    ''' <summary>
    ''' Keyed by the layer name with its prefix removed; both connection and base connection layers
    ''' land here, so one name used by both kinds makes Dictionary.Add throw.
    ''' </summary>
    Private oConnectorPoints As New Dictionary(Of String, PointD)
    ''' <summary>
    ''' Holds the centres of extension point layers, keyed the same way; none of these are returned
    ''' by GetAllConnectionPoints.
    ''' </summary>
    Private oExtenderPoints As New Dictionary(Of String, PointD)

    ''' <summary>
    ''' Line components kept apart from the outline, so they follow every transform but do not feed
    ''' the property recalculation.
    ''' </summary>
    Private oExtraDetails As New List(Of IComponent)
    ''' <summary>
    ''' Set only by LoadDXF and CopyFromExisting, and used as the cache key when a fresh load is
    ''' stored.
    ''' </summary>
    Private sSourceFilePath As String = ""

    ''' <summary>
    ''' The four corners start at a default PointD and get real values only from LoadDXF or
    ''' CopyFromExisting; after a flip they keep their names although their places are mirrored.
    ''' </summary>
    Private oBottomLeftPoint As New PointD
    Private oTopLeftPoint As New PointD
    Private oTopRightPoint As New PointD
    Private oBottomRightPoint As New PointD

#End Region

#Region "New()"

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first, so the field collections exist before
    ''' CopyFromExisting refills them.
    ''' </summary>
    Public Sub New(ByVal SourceELMParametric As ELMParametric)
        Me.New()
        Me.CopyFromExisting(SourceELMParametric)
    End Sub

#End Region

#Region "Public Sub Methods"

    Public ReadOnly Property SourceFilePath() As String
        Get
            Return sSourceFilePath
        End Get
    End Property

    ''' <summary>
    ''' Replacing the whole dictionary raises a change notice, but the Add and Clear calls used
    ''' elsewhere change the same dictionary without one.
    ''' </summary>
    Public Property ConnectorPoints() As Dictionary(Of String, PointD)
        Get
            Return oConnectorPoints
        End Get
        Set(ByVal value As Dictionary(Of String, PointD))
            oConnectorPoints = value
            OnPropertyChanged("ConnectorPoints")
        End Set
    End Property

    Public Property ExtenderPoints() As Dictionary(Of String, PointD)
        Get
            Return oExtenderPoints
        End Get
        Set(ByVal value As Dictionary(Of String, PointD))
            oExtenderPoints = value
            OnPropertyChanged("ExtenderPoints")
        End Set
    End Property

    Public Property ExtraDetails() As List(Of IComponent)
        Get
            Return oExtraDetails
        End Get
        Set(ByVal value As List(Of IComponent))
            oExtraDetails = value
            OnPropertyChanged("ExtraDetails")
        End Set
    End Property

    Public Property BottomLeftPoint() As PointD
        Get
            Return oBottomLeftPoint
        End Get
        Set(ByVal value As PointD)
            oBottomLeftPoint = value
            OnPropertyChanged("BottomLeftPoint")
        End Set
    End Property

    Public Property TopLeftPoint() As PointD
        Get
            Return oTopLeftPoint
        End Get
        Set(ByVal value As PointD)
            oTopLeftPoint = value
            OnPropertyChanged("TopLeftPoint")
        End Set
    End Property

    Public Property TopRightPoint() As PointD
        Get
            Return oTopRightPoint
        End Get
        Set(ByVal value As PointD)
            oTopRightPoint = value
            OnPropertyChanged("TopRightPoint")
        End Set
    End Property

    Public Property BottomRightPoint() As PointD
        Get
            Return oBottomRightPoint
        End Get
        Set(ByVal value As PointD)
            oBottomRightPoint = value
            OnPropertyChanged("BottomRightPoint")
        End Set
    End Property

    ''' <summary>
    ''' Loads with no cache, so the file is always read and nothing is stored.
    ''' </summary>
    Public Sub LoadDXF(ByVal FilePath As String)
        LoadDXF(FilePath, Nothing)
    End Sub

    ''' <summary>
    ''' When PreviousLoadedCache is given, it is consulted first and updated after a fresh load.
    ''' Points, extra details and outline lines from an earlier load are cleared first.
    ''' </summary>
    Public Sub LoadDXF(ByVal FilePath As String, ByVal PreviousLoadedCache As Dictionary(Of String, ELMParametric))
        ' Set on a cache hit so the whole file parse below is skipped; the cached copy then
        ' supplies every field through CopyFromExisting.
        Dim bAlreadyLoaded As Boolean = False
        If Not IsNothing(PreviousLoadedCache) Then
            If PreviousLoadedCache.ContainsKey(FilePath) Then
                CopyFromExisting(PreviousLoadedCache(FilePath))
                bAlreadyLoaded = True
            End If
        End If

        If Not bAlreadyLoaded Then
            Dim sValueTypeName As String
            ' Reference points are gathered first and turned into a line only after all layers are
            ' read.
            Dim oContainers As ArrayList = SharedLibrary.DrawingHelpers.LoadDXFToPrimeContainer(FilePath)
            Dim oVirtualLengthLineRefPoints As New List(Of PointD)
            ' Cleared only on a fresh load; on a cache hit CopyFromExisting does its own clearing.
            ConnectorPoints.Clear()
            ExtenderPoints.Clear()
            ExtraDetails.Clear()
            Components.Clear()

            For Each oContainer As Primes.PrimeContainer In oContainers
                For Each oLayer As Primes.LayerContainer In oContainer.oLayers
                    ' The ElseIf order decides which test a layer name meets first. The key keeps
                    ' what follows the prefix, so "#Extension Point# A" gives key "A". The point
                    ' is the centre of the layer's bounds, e.g. X=10, Y=20, Width=4, Height=6
                    ' gives (12, 23).
                    If oLayer.sLayerName.Contains("#Extension Point# ") Then
                        ExtenderPoints.Add(oLayer.sLayerName.Remove(0, "#Extension Point# ".Length), New PointD(oLayer.Limits.X + oLayer.Limits.Width / 2, oLayer.Limits.Y + oLayer.Limits.Height / 2))

                    ElseIf oLayer.sLayerName.Contains("#Connection Point# ") Then
                        ConnectorPoints.Add(oLayer.sLayerName.Remove(0, "#Connection Point# ".Length), New PointD(oLayer.Limits.X + oLayer.Limits.Width / 2, oLayer.Limits.Y + oLayer.Limits.Height / 2))

                    ElseIf oLayer.sLayerName.Contains("#Base Connection Point# ") Then
                        ConnectorPoints.Add(oLayer.sLayerName.Remove(0, "#Base Connection Point# ".Length), New PointD(oLayer.Limits.X + oLayer.Limits.Width / 2, oLayer.Limits.Y + oLayer.Limits.Height / 2))

                    ElseIf oLayer.sLayerName.Contains("#Virtual Length Line Reference Points#") Then
                        oVirtualLengthLineRefPoints.Add(New PointD(oLayer.Limits.X + oLayer.Limits.Width / 2, oLayer.Limits.Y + oLayer.Limits.Height / 2))

                    ElseIf oLayer.sLayerName.Contains("#Extra Detail# ") Then
                        ' Only primitives whose runtime type name is exactly DrawLine are kept;
                        ' any other primitive, and any subclass, is skipped.
                        For Each oPrime As Object In oLayer.oPrimes
                            sValueTypeName = oPrime.GetType.ToString
                            If sValueTypeName = GetType(Primes.DrawLine).ToString Then
                                Dim oLine As New LineComponent(DirectCast(oPrime, Primes.DrawLine))
                                ExtraDetails.Add(oLine)
                            End If
                        Next
                    Else
                        ' Every layer that matches no marker prefix adds its lines to the outline
                        ' components that drive the recalculated bounds.
                        For Each oPrime As Object In oLayer.oPrimes
                            sValueTypeName = oPrime.GetType.ToString
                            If sValueTypeName = GetType(Primes.DrawLine).ToString Then
                                Dim oLine As New LineComponent(DirectCast(oPrime, Primes.DrawLine))
                                Components.Add(oLine)
                            End If
                        Next

                    End If
                Next
            Next

            ' The outline is sorted and the properties recalculated before the lines below read
            ' StartX, StartY, Width and Height.
            SortComponentsClockwise()
            RecalcuatePropertiesFromComponents()

            sSourceFilePath = FilePath

            ' Length follows the vertical extent and Thickness the horizontal one.
            Length = Height
            Thickness = Width

            ' Both reference lines cross the bounds through their centre: length runs bottom to
            ' top at mid width, thickness runs left to right at mid height. With StartX=0,
            ' StartY=0, Width=4, Height=10 they are (2,0)-(2,10) and (0,5)-(4,5).
            LengthReferenceLine = New LineComponent(New PointD(StartX + (Width / 2), StartY), New PointD(StartX + (Width / 2), StartY + Height))
            ThicknessReferenceLine = New LineComponent(New PointD(StartX, StartY + (Height / 2)), New PointD(StartX + Width, StartY + (Height / 2)))

            ' Exactly two reference points are needed. They are ordered so the lower Y comes
            ' first, which makes the line run upward like the length line. Any other count falls
            ' back to that length line.
            If oVirtualLengthLineRefPoints.Count = 2 Then
                Dim oP1, oP2 As PointD
                If oVirtualLengthLineRefPoints(0).Y < oVirtualLengthLineRefPoints(1).Y Then
                    oP1 = oVirtualLengthLineRefPoints(0)
                    oP2 = oVirtualLengthLineRefPoints(1)
                Else
                    oP1 = oVirtualLengthLineRefPoints(1)
                    oP2 = oVirtualLengthLineRefPoints(0)
                End If
                VirtualLengthReferenceLine = New LineComponent(oP1, oP2)
            Else
                VirtualLengthReferenceLine = New LineComponent(New PointD(StartX + (Width / 2), StartY), New PointD(StartX + (Width / 2), StartY + Height))
            End If

            ' Bottom is StartY and top is StartY+Height, so these names assume Y grows upward.
            BottomLeftPoint = New PointD(StartX, StartY)
            TopLeftPoint = New PointD(StartX, StartY + Height)
            TopRightPoint = New PointD(StartX + Width, StartY + Height)
            BottomRightPoint = New PointD(StartX + Width, StartY)

            ' A separate copy is stored, so its dictionaries are not the ones this instance later
            ' changes. The ExtraDetails components are added by reference, so those objects are
            ' shared with the cache.
            If Not IsNothing(PreviousLoadedCache) Then
                Dim tmpELMParmetric As New ELMParametric
                tmpELMParmetric.CopyFromExisting(Me)

                ' The key is checked again because the path may be absent on a first load or
                ' replaced on a forced reload.
                If PreviousLoadedCache.ContainsKey(Me.SourceFilePath) Then
                    PreviousLoadedCache(Me.SourceFilePath) = tmpELMParmetric
                Else
                    PreviousLoadedCache.Add(Me.SourceFilePath, tmpELMParmetric)
                End If
            End If

        End If
    End Sub

    Public Overrides Sub Rotate(PivotPoint As PointD, Radians As Double)

        ' A zero angle returns before anything is touched, so RotationAngle and the properties
        ' stay as they were.
        If SharedLibrary.MathHelpers.AngleIsZero(Radians, True) Then
            Exit Sub
        End If

        ' Points go through single precision PointF for the helper, so rotated points can drift
        ' slightly from their double values.
        Dim oPivotPoint_PointF As PointF = PivotPoint.GeneratePointF
        Dim oPointF As PointF

        For Each oComponent As IComponent In Components
            oComponent.Rotate(PivotPoint, Radians)
        Next

        For Each oComponent As IComponent In ExtraDetails
            oComponent.Rotate(PivotPoint, Radians)
        Next

        ' Keys are copied to a separate dictionary first, so the loop enumerates a snapshot rather
        ' than the dictionary it writes to.
        Dim oKeys As New Dictionary(Of String, PointD)
        oKeys.Clear()

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ConnectorPoints
            oKeys.Add(oKeyValuePair.Key, oKeyValuePair.Value)
        Next

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In oKeys
            oPointF = ConnectorPoints.Item(oKeyValuePair.Key).GeneratePointF
            ' The helper takes degrees, so radians are converted first; π/2 becomes 90. The
            ' rotated value left in oPointF is what gets written back.
            Primes.PrimeHelper.Rotate(oPointF, Radians * (180 / Math.PI), oPivotPoint_PointF)
            ConnectorPoints(oKeyValuePair.Key) = New PointD(oPointF)
        Next

        oKeys.Clear()

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ExtenderPoints
            oKeys.Add(oKeyValuePair.Key, oKeyValuePair.Value)
        Next

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In oKeys
            oPointF = ExtenderPoints.Item(oKeyValuePair.Key).GeneratePointF
            Primes.PrimeHelper.Rotate(oPointF, Radians * (180 / Math.PI), oPivotPoint_PointF)
            ExtenderPoints(oKeyValuePair.Key) = New PointD(oPointF)
        Next


        oPointF = BottomLeftPoint.GeneratePointF
        Primes.PrimeHelper.Rotate(oPointF, Radians * (180 / Math.PI), oPivotPoint_PointF)
        BottomLeftPoint = New PointD(oPointF)

        oPointF = TopLeftPoint.GeneratePointF
        Primes.PrimeHelper.Rotate(oPointF, Radians * (180 / Math.PI), oPivotPoint_PointF)
        TopLeftPoint = New PointD(oPointF)

        oPointF = TopRightPoint.GeneratePointF
        Primes.PrimeHelper.Rotate(oPointF, Radians * (180 / Math.PI), oPivotPoint_PointF)
        TopRightPoint = New PointD(oPointF)

        oPointF = BottomRightPoint.GeneratePointF
        Primes.PrimeHelper.Rotate(oPointF, Radians * (180 / Math.PI), oPivotPoint_PointF)
        BottomRightPoint = New PointD(oPointF)

        LengthReferenceLine.Rotate(PivotPoint, Radians)
        ThicknessReferenceLine.Rotate(PivotPoint, Radians)
        VirtualLengthReferenceLine.Rotate(PivotPoint, Radians)

        ' The angle builds up across calls, so two rotations of π/4 leave π/2 more than before.
        RotationAngle += Radians
        ' Recalculation runs last so the properties reflect the already rotated outline.
        RecalcuatePropertiesFromComponents()

    End Sub

    Public Overrides Sub Translate(ReferencePoint As PointD, DestinationPoint As PointD)

        ' Equal points mean a zero move, so the method returns without recalculating.
        If SharedLibrary.MathHelpers.PointsAreEqual(ReferencePoint, DestinationPoint) Then
            Exit Sub
        End If

        For Each oComponent As IComponent In Components
            oComponent.Translate(ReferencePoint, DestinationPoint)
        Next

        For Each oComponent As IComponent In ExtraDetails
            oComponent.Translate(ReferencePoint, DestinationPoint)
        Next

        ' Every point moves by the same offset from reference to destination; with reference (0,0)
        ' and destination (5,-2), the point (1,1) becomes (6,-1).
        Dim nRelativeVectorX As Double = DestinationPoint.X - ReferencePoint.X
        Dim nRelativeVectorY As Double = DestinationPoint.Y - ReferencePoint.Y

        ' Same snapshot of keys as in Rotate, so no value is written into the dictionary being
        ' enumerated.
        Dim oKeys As New Dictionary(Of String, PointD)
        oKeys.Clear()

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ConnectorPoints
            oKeys.Add(oKeyValuePair.Key, oKeyValuePair.Value)
        Next

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In oKeys
            nRelativeVectorX = DestinationPoint.X - ReferencePoint.X
            nRelativeVectorY = DestinationPoint.Y - ReferencePoint.Y
            ConnectorPoints(oKeyValuePair.Key) = New PointD(ConnectorPoints(oKeyValuePair.Key).X + nRelativeVectorX, ConnectorPoints(oKeyValuePair.Key).Y + nRelativeVectorY)
        Next

        oKeys.Clear()

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ExtenderPoints
            oKeys.Add(oKeyValuePair.Key, oKeyValuePair.Value)
        Next

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In oKeys
            nRelativeVectorX = DestinationPoint.X - ReferencePoint.X
            nRelativeVectorY = DestinationPoint.Y - ReferencePoint.Y
            ExtenderPoints(oKeyValuePair.Key) = New PointD(ExtenderPoints(oKeyValuePair.Key).X + nRelativeVectorX, ExtenderPoints(oKeyValuePair.Key).Y + nRelativeVectorY)
        Next

        nRelativeVectorX = DestinationPoint.X - ReferencePoint.X
        nRelativeVectorY = DestinationPoint.Y - ReferencePoint.Y
        BottomLeftPoint = New PointD(BottomLeftPoint.X + nRelativeVectorX, BottomLeftPoint.Y + nRelativeVectorY)
        TopLeftPoint = New PointD(TopLeftPoint.X + nRelativeVectorX, TopLeftPoint.Y + nRelativeVectorY)
        TopRightPoint = New PointD(TopRightPoint.X + nRelativeVectorX, TopRightPoint.Y + nRelativeVectorY)
        BottomRightPoint = New PointD(BottomRightPoint.X + nRelativeVectorX, BottomRightPoint.Y + nRelativeVectorY)

        LengthReferenceLine.Translate(ReferencePoint, DestinationPoint)
        ThicknessReferenceLine.Translate(ReferencePoint, DestinationPoint)
        VirtualLengthReferenceLine.Translate(ReferencePoint, DestinationPoint)

        RecalcuatePropertiesFromComponents()

    End Sub

    ''' <summary>
    ''' Mirrors about the horizontal line through ReferencePoint.Y. Each Y becomes 2·ref.Y − Y, e.g.
    ''' ref.Y=10 and Y=3 gives 17; X is unchanged.
    ''' </summary>
    Public Overrides Sub FlipVertically(ReferencePoint As PointD)

        For Each oComponent As IComponent In Components
            oComponent.FlipVertically(ReferencePoint)
        Next

        For Each oComponent As IComponent In ExtraDetails
            oComponent.FlipVertically(ReferencePoint)
        Next

        Dim oKeys As New Dictionary(Of String, PointD)
        oKeys.Clear()

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ConnectorPoints
            oKeys.Add(oKeyValuePair.Key, oKeyValuePair.Value)
        Next

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In oKeys
            ConnectorPoints(oKeyValuePair.Key) = New PointD(oKeyValuePair.Value.X, oKeyValuePair.Value.Y + ((ReferencePoint.Y - oKeyValuePair.Value.Y) * 2))
        Next

        oKeys.Clear()

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ExtenderPoints
            oKeys.Add(oKeyValuePair.Key, oKeyValuePair.Value)
        Next

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In oKeys
            ExtenderPoints(oKeyValuePair.Key) = New PointD(oKeyValuePair.Value.X, oKeyValuePair.Value.Y + ((ReferencePoint.Y - oKeyValuePair.Value.Y) * 2))
        Next

        ' The corners are mirrored but keep their names, so BottomLeftPoint now lies on the top
        ' side.
        BottomLeftPoint = New PointD(BottomLeftPoint.X, BottomLeftPoint.Y + ((ReferencePoint.Y - BottomLeftPoint.Y) * 2))
        TopLeftPoint = New PointD(TopLeftPoint.X, TopLeftPoint.Y + ((ReferencePoint.Y - TopLeftPoint.Y) * 2))
        TopRightPoint = New PointD(TopRightPoint.X, TopRightPoint.Y + ((ReferencePoint.Y - TopRightPoint.Y) * 2))
        BottomRightPoint = New PointD(BottomRightPoint.X, BottomRightPoint.Y + ((ReferencePoint.Y - BottomRightPoint.Y) * 2))

        LengthReferenceLine.FlipVertically(ReferencePoint)
        ThicknessReferenceLine.FlipVertically(ReferencePoint)
        VirtualLengthReferenceLine.FlipVertically(ReferencePoint)

        RecalcuatePropertiesFromComponents()

    End Sub

    ''' <summary>
    ''' Mirrors about the vertical line through ReferencePoint.X. Each X becomes 2·ref.X − X, e.g.
    ''' ref.X=4 and X=1 gives 7; Y is unchanged.
    ''' </summary>
    Public Overrides Sub FlipHorizontally(ReferencePoint As PointD)

        For Each oComponent As IComponent In Components
            oComponent.FlipHorizontally(ReferencePoint)
        Next

        For Each oComponent As IComponent In ExtraDetails
            oComponent.FlipHorizontally(ReferencePoint)
        Next

        Dim oKeys As New Dictionary(Of String, PointD)
        oKeys.Clear()

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ConnectorPoints
            oKeys.Add(oKeyValuePair.Key, oKeyValuePair.Value)
        Next

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In oKeys
            ConnectorPoints(oKeyValuePair.Key) = New PointD(oKeyValuePair.Value.X + ((ReferencePoint.X - oKeyValuePair.Value.X) * 2), oKeyValuePair.Value.Y)
        Next

        oKeys.Clear()

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ExtenderPoints
            oKeys.Add(oKeyValuePair.Key, oKeyValuePair.Value)
        Next

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In oKeys
            ExtenderPoints(oKeyValuePair.Key) = New PointD(oKeyValuePair.Value.X + ((ReferencePoint.X - oKeyValuePair.Value.X) * 2), oKeyValuePair.Value.Y)
        Next

        BottomLeftPoint = New PointD(BottomLeftPoint.X + ((ReferencePoint.X - BottomLeftPoint.X) * 2), BottomLeftPoint.Y)
        TopLeftPoint = New PointD(TopLeftPoint.X + ((ReferencePoint.X - TopLeftPoint.X) * 2), TopLeftPoint.Y)
        TopRightPoint = New PointD(TopRightPoint.X + ((ReferencePoint.X - TopRightPoint.X) * 2), TopRightPoint.Y)
        BottomRightPoint = New PointD(BottomRightPoint.X + ((ReferencePoint.X - BottomRightPoint.X) * 2), BottomRightPoint.Y)

        LengthReferenceLine.FlipHorizontally(ReferencePoint)
        ThicknessReferenceLine.FlipHorizontally(ReferencePoint)
        VirtualLengthReferenceLine.FlipHorizontally(ReferencePoint)

        RecalcuatePropertiesFromComponents()

    End Sub


#End Region

#Region "Public Function Methods"

    Public Overrides ReadOnly Property ELMType As PKLibrary.ELMParametricTypes
        Get
            Return ELMParametricTypes.Standard
        End Get
    End Property

    ''' <summary>
    ''' Returns a new list in the dictionary's enumeration order, so callers can change the list
    ''' without touching ConnectorPoints; extension points are not included.
    ''' </summary>
    Public Overrides Function GetAllConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
        Dim oRet As New List(Of KeyValuePair(Of String, PointD))

        For Each oKeyValuePair As KeyValuePair(Of String, PointD) In ConnectorPoints
            oRet.Add(oKeyValuePair)
        Next

        Return oRet

    End Function

    ''' <summary>
    ''' Nothing is filtered here; it returns the same entries as GetAllConnectionPoints in a
    ''' separate list.
    ''' </summary>
    Public Overrides Function GetAllUnusedConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
        Dim oRet As New List(Of KeyValuePair(Of String, PointD))
        oRet.AddRange(GetAllConnectionPoints)
        Return oRet
    End Function

#End Region

#Region "Public Methods"


    ''' <summary>
    ''' The base class copies its part first. The dictionaries and list here are refilled entry by
    ''' entry, so this instance keeps its own collection objects instead of taking the source's.
    ''' </summary>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As ELMParametric)
        MyBase.CopyFromExisting(SourceObject)

        ConnectorPoints.Clear()
        For Each kvp As KeyValuePair(Of String, PointD) In SourceObject.ConnectorPoints
            ConnectorPoints.Add(kvp.Key, kvp.Value)
        Next

        ExtenderPoints.Clear()
        For Each kvp As KeyValuePair(Of String, PointD) In SourceObject.ExtenderPoints
            ExtenderPoints.Add(kvp.Key, kvp.Value)
        Next

        ExtraDetails.Clear()
        For Each oComponent As IComponent In SourceObject.ExtraDetails
            ' Component objects are shared with the source, not cloned, so transforming one
            ' instance's extra details also moves the other's.
            ExtraDetails.Add(oComponent)
        Next

        ' Copying the path keeps a cached copy and the instance loaded from it under the same
        ' cache key.
        Me.sSourceFilePath = SourceObject.SourceFilePath

        Me.BottomLeftPoint = SourceObject.BottomLeftPoint
        Me.TopLeftPoint = SourceObject.TopLeftPoint
        Me.TopRightPoint = SourceObject.TopRightPoint
        Me.BottomRightPoint = SourceObject.BottomRightPoint

    End Sub

#End Region

End Class
