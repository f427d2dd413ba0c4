' Loads a parametric element outline from a DXF drawing and keeps its geometry in step through
' rotate, translate and flip operations. LoadDXF sorts each layer by its name prefix into one of
' five places: named connector points, named extender points, optional virtual length points,
' extra detail lines or outline lines. It then derives length, thickness, reference lines and four
' corner points from the extent. An optional dictionary keyed by file path lets a repeat load copy
' an earlier result instead of reading the file. Each transform applies the same change to the
' outline components, extra details, both point dictionaries, the four corners and the three
' reference lines, and ends with RecalcuatePropertiesFromComponents.
Imports System.Collections.Generic
Imports System.Collections
Imports System.Drawing
Imports System.Linq
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.SharedLibrary 
Imports ZALDETIA.Framework.CommonLibrary
Imports DorroTo.RenderControl.Primes

''' <summary>
''' Standard element type whose attachment points come from DXF layer names; Components, the three
''' reference lines and RotationAngle are inherited members.
''' </summary>
Public Class ELMParametric
    Inherits PKLibrary.AELMParametric

    ''' <summary>
    ''' Named connection points; both '#Connection Point# ' and '#Base Connection Point# ' layers
    ''' land here, keyed by the text after the prefix, so the two kinds share one key space.
    ''' </summary>
    Private oConnectorPoints As New Generic.Dictionary(Of String, PointD)
    ''' <summary>
    ''' Named extension points from '#Extension Point# ' layers; GetAllConnectionPoints does not
    ''' include them.
    ''' </summary>
    Private oExtenderPoints As New Generic.Dictionary(Of String, PointD)
    ''' <summary>
    ''' Lines from '#Extra Detail# ' layers, held apart from Components but moved by every transform
    ''' alongside them.
    ''' </summary>
    Private oExtraDetails As New Generic.List(Of IComponent)
    ''' <summary>
    ''' Empty until LoadDXF reads a file or CopyFromExisting copies a path; also the key under which
    ''' a loaded result is cached.
    ''' </summary>
    Private sSourceFilePath As String = ""

    ''' <summary>
    ''' Corners of the outline's extent at load time; transforms carry them with the shape, so after
    ''' a rotation they need not be axis-aligned.
    ''' </summary>
    Private oBottomLeftPoint As New PointD
    Private oTopLeftPoint As New PointD
    Private oTopRightPoint As New PointD
    Private oBottomRightPoint As New PointD

    Public Sub New()
        MyBase.New()

    End Sub
    ''' <summary>
    ''' Copy constructor: runs the plain constructor first, then fills the state through
    ''' CopyFromExisting.
    ''' </summary>
    Public Sub New(ByVal SourceELMParametric As ELMParametric)
        Me.New()
        Me.CopyFromExisting(SourceELMParametric)
    End Sub

    Public ReadOnly Property SourceFilePath() As String
        Get
            Return sSourceFilePath
        End Get
    End Property


    ''' <summary>
    ''' Replacing the dictionary raises a change notification; Clear and Add on the returned
    ''' dictionary, as LoadDXF and CopyFromExisting use them, raise none. The same holds for
    ''' ExtenderPoints and ExtraDetails.
    ''' </summary>
    Public Property ConnectorPoints() As Generic.Dictionary(Of String, PointD)
        Get
            Return oConnectorPoints
        End Get
        Set(ByVal value As Generic.Dictionary(Of String, PointD))
            oConnectorPoints = value
            OnPropertyChanged("ConnectorPoints")
        End Set
    End Property

    Public Property ExtenderPoints() As Generic.Dictionary(Of String, PointD)
        Get
            Return oExtenderPoints
        End Get
        Set(ByVal value As Generic.Dictionary(Of String, PointD))
            oExtenderPoints = value
            OnPropertyChanged("ExtenderPoints")
        End Set
    End Property

    Public Property ExtraDetails() As Generic.List(Of IComponent)
        Get
            Return oExtraDetails
        End Get
        Set(ByVal value As Generic.List(Of IComponent))
            oExtraDetails = value
            OnPropertyChanged("ExtraDetails")
        End Set
    End Property

#Region " Additional Properties "
    Public Property BottomLeftPoint() As PointD
        Get
            Return oBottomLeftPoint
        End Get
        Set(ByVal Value As PointD)
            oBottomLeftPoint = Value
            OnPropertyChanged("BottomLeftPoint")
        End Set
    End Property

    Public Property TopLeftPoint() As PointD
        Get
            Return oTopLeftPoint
        End Get
        Set(ByVal Value As PointD)
            oTopLeftPoint = Value
            OnPropertyChanged("TopLeftPoint")
        End Set
    End Property

    Public Property TopRightPoint() As PointD
        Get
            Return oTopRightPoint
        End Get
        Set(ByVal Value As PointD)
            oTopRightPoint = Value
            OnPropertyChanged("TopRightPoint")
        End Set
    End Property

    Public Property BottomRightPoint() As PointD
        Get
            Return oBottomRightPoint
        End Get
        Set(ByVal Value As PointD)
            oBottomRightPoint = Value
            OnPropertyChanged("BottomRightPoint")
        End Set
    End Property

#End Region

#Region " File Loading Functions "

    ''' <summary>
    ''' Loads with no cache, so the file is always read and nothing is stored.
    ''' </summary>
    Public Sub LoadDXF(ByVal FilePath As String)
        LoadDXF(FilePath, Nothing)
    End Sub

    ''' <summary>
    ''' On a cache hit the whole state is copied from the cached instance and the file is not
    ''' opened; sSourceFilePath then comes from that instance.
    ''' </summary>
    Public Sub LoadDXF(ByVal FilePath As String, ByVal PreviousLoadedCache As Generic.Dictionary(Of String, ELMParametric))
        Dim bCachingUsed As Boolean = False
        If Not IsNothing(PreviousLoadedCache) Then

            If PreviousLoadedCache.ContainsKey(FilePath) Then
                Me.CopyFromExisting(PreviousLoadedCache(FilePath))
                bCachingUsed = True
            End If
        End If

        If Not bCachingUsed Then
            'Call base detail editor functions
            Dim PrimeContainer As ArrayList = SharedLibrary.DrawingHelpers.LoadDXFToPrimeContainer(FilePath)
            ' The point sets, extra details and outline lines are cleared first, so nothing
            ' from an earlier load remains. A second layer that gives the same name makes
            ' Dictionary.Add throw.
            Me.ConnectorPoints.Clear()
            Me.ExtenderPoints.Clear()
            Me.ExtraDetails.Clear()
            Components.Clear()
            Dim oTempVirtualPoints As New Generic.List(Of PointD)

            For Each objPrimeContainer As Controls.RenderControl.Primes.PrimeContainer In PrimeContainer
                For Each objLayerContainer As Controls.RenderControl.Primes.LayerContainer In objPrimeContainer.oLayers
                    ' Names are tested in this order with Contains, so a layer matches at most one
                    ' branch. The key is the name with the prefix's length cut from its front,
                    ' e.g. '#Extension Point# E1' gives 'E1'. Each point is the centre of the
                    ' layer's Limits: X 10, Width 4, Y 20, Height 6 gives (12, 23).
                    If objLayerContainer.sLayerName.Contains("#Extension Point# ") Then
                        ExtenderPoints.Add(objLayerContainer.sLayerName.Remove(0, "#Extension Point# ".Length), New PointD(objLayerContainer.Limits.X + objLayerContainer.Limits.Width / 2, objLayerContainer.Limits.Y + objLayerContainer.Limits.Height / 2))
                    ElseIf objLayerContainer.sLayerName.Contains("#Connection Point# ") Then
                        ' '#Base Connection Point# ' is not matched by the test above, because its
                        ' '#' sits before 'Base', so it reaches its own branch; both kinds go into
                        ' ConnectorPoints.
                        ConnectorPoints.Add(objLayerContainer.sLayerName.Remove(0, "#Connection Point# ".Length), New PointD(objLayerContainer.Limits.X + objLayerContainer.Limits.Width / 2, objLayerContainer.Limits.Y + objLayerContainer.Limits.Height / 2))
                    ElseIf objLayerContainer.sLayerName.Contains("#Base Connection Point# ") Then
                        ConnectorPoints.Add(objLayerContainer.sLayerName.Remove(0, "#Base Connection Point# ".Length), New PointD(objLayerContainer.Limits.X + objLayerContainer.Limits.Width / 2, objLayerContainer.Limits.Y + objLayerContainer.Limits.Height / 2))
                    ElseIf objLayerContainer.sLayerName.Contains("#Virtual Length Line Reference Points#") Then
                        ' No name is kept for these layers; only the centre is collected, and the
                        ' count decides below whether the points are used.
                        oTempVirtualPoints.Add(New PointD(objLayerContainer.Limits.X + objLayerContainer.Limits.Width / 2, objLayerContainer.Limits.Y + objLayerContainer.Limits.Height / 2))
                    ElseIf objLayerContainer.sLayerName.Contains("#Extra Detail# ") Then
                        ' Only primitives whose runtime type name equals DrawLine's become
                        ' LineComponents; any other primitive, including a type derived from
                        ' DrawLine, is skipped.
                        For Each oRenderObject As Object In objLayerContainer.oPrimes
                            Dim ObjectType As String = oRenderObject.GetType().ToString
                            If ObjectType = GetType(DrawLine).ToString Then
                                Dim NewLine As New LineComponent(CType(oRenderObject, DrawLine))
                                Me.ExtraDetails.Add(NewLine)
                            End If
                        Next
                    Else
                        ' Any layer without a recognised prefix is outline geometry; its lines go
                        ' into Components, which the sort and recalculation below work on.
                        For Each oRenderObject As Object In objLayerContainer.oPrimes
                            Dim ObjectType As String = oRenderObject.GetType().ToString
                            If ObjectType = GetType(DrawLine).ToString Then
                                Dim NewLine As New LineComponent(CType(oRenderObject, DrawLine))
                                Components.Add(NewLine)
                            End If
                        Next
                    End If
                Next
            Next

            ' Length, Thickness, the reference lines and the corners below all read StartX,
            ' StartY, Width and Height as they stand after these two calls.
            SortComponentsClockwise()
            RecalcuatePropertiesFromComponents()
            sSourceFilePath = FilePath

            ' Vertical extent is taken as length and horizontal as thickness: Width 50, Height 200
            ' gives Length 200 and Thickness 50.
            Length = Height
            Thickness = Width

            ' The length line runs up the vertical centre and the thickness line across the
            ' horizontal centre; with StartX 0, StartY 0, Width 50, Height 200 they are
            ' (25,0)-(25,200) and (0,100)-(50,100).
            LengthReferenceLine = New LineComponent(New PointD(StartX + Width / 2, StartY), New PointD(StartX + Width / 2, StartY + Height), False)
            ThicknessReferenceLine = New LineComponent(New PointD(StartX, StartY + Height / 2), New PointD(StartX + Width, StartY + Height / 2), False)
            ' Exactly two virtual points give the virtual length line, ordered so it starts at the
            ' lower Y: (5, 90) and (5, 10) yield (5,10)-(5,90). Equal Y takes the second point
            ' first. Any other count, zero included, falls back to the same centre line as
            ' LengthReferenceLine.
            If oTempVirtualPoints.Count = 2 Then
                Dim Point1 As PointD
                Dim Point2 As PointD
                If oTempVirtualPoints.Item(0).Y < oTempVirtualPoints.Item(1).Y Then
                    Point1 = oTempVirtualPoints.Item(0)
                    Point2 = oTempVirtualPoints.Item(1)
                Else
                    Point1 = oTempVirtualPoints.Item(1)
                    Point2 = oTempVirtualPoints.Item(0)
                End If

                VirtualLengthReferenceLine = New LineComponent(Point1, Point2, False)
            Else
                VirtualLengthReferenceLine = New LineComponent(New PointD(StartX + Width / 2, StartY), New PointD(StartX + Width / 2, StartY + Height), False)
            End If

            ' The corners are taken from the unrotated bounding box, and then follow every
            ' Rotate, Translate and flip.
            BottomLeftPoint = New PointD(StartX, StartY)
            TopLeftPoint = New PointD(StartX, StartY + Height)
            TopRightPoint = New PointD(StartX + Width, StartY + Height)
            BottomRightPoint = New PointD(StartX + Width, StartY)

            ' A separate instance is stored rather than Me, with its own connector and extender
            ' dictionaries, so later transforms on this object do not move those entries. Its
            ' ExtraDetails list holds the same component objects, since CopyFromExisting adds them
            ' as they are. An existing key is overwritten, otherwise added.
            If Not IsNothing(PreviousLoadedCache) Then
                Dim CachedELMParametric As New ELMParametric
                CachedELMParametric.CopyFromExisting(Me)
                If PreviousLoadedCache.ContainsKey(Me.SourceFilePath) Then
                    PreviousLoadedCache.Item(Me.SourceFilePath) = CachedELMParametric
                Else
                    PreviousLoadedCache.Add(Me.SourceFilePath, CachedELMParametric)
                End If

            End If

        End If

    End Sub


#End Region

#Region " Shape Manipulation Functions "
    ''' <summary>
    ''' A zero angle returns before any state or RotationAngle changes. Components, extra details
    ''' and reference lines receive the angle in radians. The named points and corners go through
    ''' PrimeHelper.Rotate in degrees as single-precision PointF values, e.g. Math.PI / 2 becomes
    ''' 90.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double)
        If MathHelpers.AngleIsZero(Radians, True) Then Exit Sub

        Dim PivotPF As PointF = PivotPoint.GeneratePointF()


        For Each objComponent As IComponent In Me.Components
            objComponent.Rotate(PivotPoint, Radians)
        Next
        For Each objComponent As IComponent In Me.ExtraDetails
            objComponent.Rotate(PivotPoint, Radians)
        Next

        ' Entries are copied to a separate dictionary and that copy is enumerated, so
        ' ConnectorPoints can be written inside the loop; assigning into a Dictionary while
        ' enumerating it can invalidate the enumerator. Each value is read from ConnectorPoints,
        ' passed to PrimeHelper.Rotate in tempPointF, and what tempPointF then holds is stored as
        ' a new PointD.
        Dim TempGetPocket As New Generic.Dictionary(Of String, PointD)
        Dim tempPointF As PointF
        TempGetPocket.Clear()
        For Each kvp As Generic.KeyValuePair(Of String, PointD) In Me.ConnectorPoints
            TempGetPocket.Add(kvp.Key, kvp.Value)
        Next
        For Each kvp As Generic.KeyValuePair(Of String, PointD) In TempGetPocket
            tempPointF = Me.ConnectorPoints(kvp.Key).GeneratePointF
            PrimeHelper.Rotate(tempPointF, Convert.ToSingle(Radians * (180 / Math.PI)), PivotPF)
            Me.ConnectorPoints(kvp.Key) = New PointD(tempPointF)
        Next

        ' Same copy-then-write pattern for the extender points.
        TempGetPocket.Clear()
        For Each kvp As Generic.KeyValuePair(Of String, PointD) In Me.ExtenderPoints
            TempGetPocket.Add(kvp.Key, kvp.Value)
        Next
        For Each kvp As Generic.KeyValuePair(Of String, PointD) In TempGetPocket
            tempPointF = Me.ExtenderPoints(kvp.Key).GeneratePointF
            PrimeHelper.Rotate(tempPointF, Convert.ToSingle(Radians * (180 / Math.PI)), PivotPF)
            Me.ExtenderPoints(kvp.Key) = New PointD(tempPointF)
        Next

        ' The four corners follow the same path, staying on the rotated outline instead of being
        ' rebuilt from the extent.
        tempPointF = Me.BottomLeftPoint.GeneratePointF
        PrimeHelper.Rotate(tempPointF, Convert.ToSingle(Radians * (180 / Math.PI)), PivotPF)
        Me.BottomLeftPoint = New PointD(tempPointF)

        tempPointF = Me.TopLeftPoint.GeneratePointF
        PrimeHelper.Rotate(tempPointF, Convert.ToSingle(Radians * (180 / Math.PI)), PivotPF)
        Me.TopLeftPoint = New PointD(tempPointF)

        tempPointF = Me.TopRightPoint.GeneratePointF
        PrimeHelper.Rotate(tempPointF, Convert.ToSingle(Radians * (180 / Math.PI)), PivotPF)
        Me.TopRightPoint = New PointD(tempPointF)

        tempPointF = Me.BottomRightPoint.GeneratePointF
        PrimeHelper.Rotate(tempPointF, Convert.ToSingle(Radians * (180 / Math.PI)), PivotPF)
        Me.BottomRightPoint = New PointD(tempPointF)

        Me.LengthReferenceLine.Rotate(PivotPoint, Radians)
        Me.ThicknessReferenceLine.Rotate(PivotPoint, Radians)
        Me.VirtualLengthReferenceLine.Rotate(PivotPoint, Radians)

        ' RotationAngle accumulates in radians: starting at 0, two calls with Math.PI / 4 leave
        ' Math.PI / 2. Recalculation runs after every piece has moved.
        Me.RotationAngle = Me.RotationAngle + Radians
        RecalcuatePropertiesFromComponents()
    End Sub

    ''' <summary>
    ''' Equal points return at once. Named points and corners are shifted by DestinationPoint minus
    ''' ReferencePoint: reference (1, 2) and destination (4, 0) give a shift of (3, -2), so a
    ''' connector at (10, 10) moves to (13, 8).
    ''' </summary>
    Public Overrides Sub Translate(ByVal ReferencePoint As PointD, ByVal DestinationPoint As PointD)
        If MathHelpers.PointsAreEqual(ReferencePoint, DestinationPoint) Then Exit Sub

        For Each objComponent As IComponent In Me.Components
            objComponent.Translate(ReferencePoint, DestinationPoint)
        Next
        For Each objComponent As IComponent In Me.ExtraDetails
            objComponent.Translate(ReferencePoint, DestinationPoint)
        Next

        Dim XShift As Double = DestinationPoint.X - ReferencePoint.X
        Dim YShift As Double = DestinationPoint.Y - ReferencePoint.Y

        ' Enumerating a copy lets ConnectorPoints be reassigned inside the loop; the same holds
        ' for ExtenderPoints below. The shift is the same on every pass.
        Dim TempGetPocket As New Generic.Dictionary(Of String, PointD)
        TempGetPocket.Clear()
        For Each kvp As Generic.KeyValuePair(Of String, PointD) In Me.ConnectorPoints
            TempGetPocket.Add(kvp.Key, kvp.Value)
        Next
        For Each kvp As Generic.KeyValuePair(Of String, PointD) In TempGetPocket
            XShift = DestinationPoint.X - ReferencePoint.X
            YShift = DestinationPoint.Y - ReferencePoint.Y
            Me.ConnectorPoints(kvp.Key) = New PointD(ConnectorPoints(kvp.Key).X + XShift, ConnectorPoints(kvp.Key).Y + YShift)
        Next

        TempGetPocket.Clear()
        For Each kvp As Generic.KeyValuePair(Of String, PointD) In Me.ExtenderPoints
            TempGetPocket.Add(kvp.Key, kvp.Value)
        Next
        For Each kvp As Generic.KeyValuePair(Of String, PointD) In TempGetPocket
            XShift = DestinationPoint.X - ReferencePoint.X
            YShift = DestinationPoint.Y - ReferencePoint.Y
            Me.ExtenderPoints(kvp.Key) = New PointD(ExtenderPoints(kvp.Key).X + XShift, ExtenderPoints(kvp.Key).Y + YShift)
        Next
        XShift = DestinationPoint.X - ReferencePoint.X
        YShift = DestinationPoint.Y - ReferencePoint.Y
        Me.BottomLeftPoint = New PointD(Me.BottomLeftPoint.X + XShift, Me.BottomLeftPoint.Y + YShift)
        Me.TopLeftPoint = New PointD(Me.TopLeftPoint.X + XShift, Me.TopLeftPoint.Y + YShift)
        Me.TopRightPoint = New PointD(Me.TopRightPoint.X + XShift, Me.TopRightPoint.Y + YShift)
        Me.BottomRightPoint = New PointD(Me.BottomRightPoint.X + XShift, Me.BottomRightPoint.Y + YShift)

        ' Reference lines use their own Translate with the same two points, as the components do.
        Me.LengthReferenceLine.Translate(ReferencePoint, DestinationPoint)
        Me.ThicknessReferenceLine.Translate(ReferencePoint, DestinationPoint)
        Me.VirtualLengthReferenceLine.Translate(ReferencePoint, DestinationPoint)

        RecalcuatePropertiesFromComponents()
    End Sub


    ''' <summary>
    ''' Mirrors across the horizontal line through ReferencePoint.Y: Y + (ref.Y - Y) * 2 equals 2 *
    ''' ref.Y - Y, so ref.Y 5 sends Y 2 to 8 while X stays. Unlike Rotate and Translate there is no
    ''' early exit, and RotationAngle is left unchanged.
    ''' </summary>
    Public Overrides Sub FlipVertically(ByVal ReferencePoint As PointD)
        For Each objComponent As IComponent In Me.Components
            objComponent.FlipVertically(ReferencePoint)
        Next
        For Each objComponent As IComponent In Me.ExtraDetails
            objComponent.FlipVertically(ReferencePoint)
        Next

        Dim TempGetPocketHelper As New Generic.Dictionary(Of String, PointD)
        TempGetPocketHelper.Clear()
        For Each kvp As KeyValuePair(Of String, PointD) In Me.ConnectorPoints
            TempGetPocketHelper.Add(kvp.Key, kvp.Value)
        Next
        For Each kvp As KeyValuePair(Of String, PointD) In TempGetPocketHelper
            ' The new value is built from kvp.Value in the copy, which matches the current entry
            ' because nothing else writes ConnectorPoints during this loop.
            Me.ConnectorPoints(kvp.Key) = New PointD(kvp.Value.X, kvp.Value.Y + (ReferencePoint.Y - kvp.Value.Y) * 2)
        Next

        TempGetPocketHelper.Clear()
        For Each kvp As KeyValuePair(Of String, PointD) In Me.ExtenderPoints
            TempGetPocketHelper.Add(kvp.Key, kvp.Value)
        Next
        For Each kvp As KeyValuePair(Of String, PointD) In TempGetPocketHelper
            Me.ExtenderPoints(kvp.Key) = New PointD(kvp.Value.X, kvp.Value.Y + (ReferencePoint.Y - kvp.Value.Y) * 2)
        Next

        ' Corners are mirrored too, so after a vertical flip the point named BottomLeftPoint lies
        ' above TopLeftPoint; the names keep their load-time meaning.
        Me.BottomLeftPoint = New PointD(Me.BottomLeftPoint.X, Me.BottomLeftPoint.Y + (ReferencePoint.Y - Me.BottomLeftPoint.Y) * 2)
        Me.TopLeftPoint = New PointD(Me.TopLeftPoint.X, Me.TopLeftPoint.Y + (ReferencePoint.Y - Me.TopLeftPoint.Y) * 2)
        Me.TopRightPoint = New PointD(Me.TopRightPoint.X, Me.TopRightPoint.Y + (ReferencePoint.Y - Me.TopRightPoint.Y) * 2)
        Me.BottomRightPoint = New PointD(Me.BottomRightPoint.X, Me.BottomRightPoint.Y + (ReferencePoint.Y - Me.BottomRightPoint.Y) * 2)

        Me.LengthReferenceLine.FlipVertically(ReferencePoint)
        Me.ThicknessReferenceLine.FlipVertically(ReferencePoint)
        Me.VirtualLengthReferenceLine.FlipVertically(ReferencePoint)

        RecalcuatePropertiesFromComponents()
    End Sub
    ''' <summary>
    ''' Mirrors across the vertical line through ReferencePoint.X: 2 * ref.X - X, so ref.X 3 sends X
    ''' 10 to -4; Y is kept and RotationAngle is left unchanged.
    ''' </summary>
    Public Overrides Sub FlipHorizontally(ByVal ReferencePoint As PointD)
        For Each objComponent As IComponent In Me.Components
            objComponent.FlipHorizontally(ReferencePoint)
        Next
        For Each objComponent As IComponent In Me.ExtraDetails
            objComponent.FlipHorizontally(ReferencePoint)
        Next

        Dim TempGetPocketHelper As New Generic.Dictionary(Of String, PointD)
        TempGetPocketHelper.Clear()
        For Each kvp As KeyValuePair(Of String, PointD) In Me.ConnectorPoints
            TempGetPocketHelper.Add(kvp.Key, kvp.Value)
        Next
        For Each kvp As KeyValuePair(Of String, PointD) In TempGetPocketHelper
            Me.ConnectorPoints(kvp.Key) = New PointD(kvp.Value.X + (ReferencePoint.X - kvp.Value.X) * 2, kvp.Value.Y)
        Next

        TempGetPocketHelper.Clear()
        For Each kvp As KeyValuePair(Of String, PointD) In Me.ExtenderPoints
            TempGetPocketHelper.Add(kvp.Key, kvp.Value)
        Next
        For Each kvp As KeyValuePair(Of String, PointD) In TempGetPocketHelper
            Me.ExtenderPoints(kvp.Key) = New PointD(kvp.Value.X + (ReferencePoint.X - kvp.Value.X) * 2, kvp.Value.Y)
        Next

        Me.BottomLeftPoint = New PointD(Me.BottomLeftPoint.X + (ReferencePoint.X - Me.BottomLeftPoint.X) * 2, Me.BottomLeftPoint.Y)
        Me.TopLeftPoint = New PointD(Me.TopLeftPoint.X + (ReferencePoint.X - Me.TopLeftPoint.X) * 2, Me.TopLeftPoint.Y)
        Me.TopRightPoint = New PointD(Me.TopRightPoint.X + (ReferencePoint.X - Me.TopRightPoint.X) * 2, Me.TopRightPoint.Y)
        Me.BottomRightPoint = New PointD(Me.BottomRightPoint.X + (ReferencePoint.X - Me.BottomRightPoint.X) * 2, Me.BottomRightPoint.Y)

        Me.LengthReferenceLine.FlipHorizontally(ReferencePoint)
        Me.ThicknessReferenceLine.FlipHorizontally(ReferencePoint)
        Me.VirtualLengthReferenceLine.FlipHorizontally(ReferencePoint)

        RecalcuatePropertiesFromComponents()
    End Sub

#End Region

#Region " Line Extension Functions "
    ''' <summary>
    ''' Reports this class as the Standard kind of parametric element.
    ''' </summary>
    Public Overrides ReadOnly Property ELMType() As ELMParametricTypes
        Get
            Return ELMParametricTypes.Standard
        End Get
    End Property

    ''' <summary>
    ''' Returns a new list on each call holding every ConnectorPoints entry, connection and base
    ''' connection alike, in the dictionary's enumeration order; extender points are not included.
    ''' </summary>
    Public Overrides Function GetAllConnectionPoints() As Generic.List(Of Generic.KeyValuePair(Of String, PointD))
        Dim returnList As New Generic.List(Of Generic.KeyValuePair(Of String, PointD))
        For Each kvp As KeyValuePair(Of String, PointD) In Me.ConnectorPoints
            returnList.Add(kvp)
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Every connector point counts as unused: the list is a fresh copy of GetAllConnectionPoints,
    ''' and nothing in this class marks a point as taken.
    ''' </summary>
    Public Overrides Function GetAllUnusedConnectionPoints() As Generic.List(Of Generic.KeyValuePair(Of String, PointD))
        Dim returnList As New Generic.List(Of KeyValuePair(Of String, PointD))
        returnList.AddRange(GetAllConnectionPoints())
        Return returnList
    End Function


    ''' <summary>
    ''' Base state is copied first. Only when the source is an ELMParametric are the dictionaries,
    ''' extra details, path and corners replaced; for any other source they keep their current
    ''' values. Collections are cleared and refilled, not swapped, so this object keeps its own
    ''' collection instances and no notification fires for them.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim SourceELM As ELMParametric = TryCast(SourceObject, ELMParametric)
        If Not IsNothing(SourceELM) Then

            Me.ConnectorPoints.Clear()
            For Each kvp As Generic.KeyValuePair(Of String, PointD) In SourceELM.ConnectorPoints
                Me.ConnectorPoints.Add(kvp.Key, kvp.Value)
            Next
            Me.ExtenderPoints.Clear()
            For Each kvp As Generic.KeyValuePair(Of String, PointD) In SourceELM.ExtenderPoints
                Me.ExtenderPoints.Add(kvp.Key, kvp.Value)
            Next
            Me.ExtraDetails.Clear()
            For Each objIComponent As IComponent In SourceELM.ExtraDetails
                ' Components are added as they are, so both lists hold the same component objects.
                Me.ExtraDetails.Add(objIComponent)
            Next

            ' The field is set directly because SourceFilePath has no setter.
            Me.sSourceFilePath = SourceELM.SourceFilePath
            Me.BottomLeftPoint = SourceELM.BottomLeftPoint
            Me.TopLeftPoint = SourceELM.TopLeftPoint
            Me.TopRightPoint = SourceELM.TopRightPoint
            Me.BottomRightPoint = SourceELM.BottomRightPoint
        End If
    End Sub

    ''' <summary>
    ''' Returns a new empty instance of this type; nothing is copied here.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New ELMParametric
    End Function
#End Region

End Class
