' Models an element made of two ELMParametric parts, a start and an end, separated by a spreader
' distance. Length is derived from the spreader distance plus both parts' lengths, and setting
' Length solves back for the spreader distance. Rotate, Translate and the flips forward to both
' parts and the reference lines, then RecalcuatePropertiesFromComponents rebuilds the bounding box
' from the parts. For drawing, a copy is laid out with the start turned half a turn and stacked
' above the end, and extension lines join extender points whose keys match.
Imports DorroTo

Public Class DynamicELMParametric
    Inherits AELMParametric

#Region "Member Variables"
    Private oStartELM As New ELMParametric
    Private oEndELM As New ELMParametric

    ''' <summary>
    ''' The default of -1 feeds into Length until a spreader distance is set, directly or through
    ''' the Length setter.
    ''' </summary>
    Private dSpreaderDistance As Double = -1
    Private bTranslated As Boolean = False
    ''' <summary>
    ''' Chooses whether Length uses the parts' VirtualLengthReferenceLine lengths or their plain
    ''' Length values.
    ''' </summary>
    Private bCalculateFromVirtualLength As Boolean = True
#End Region

#Region "Constructors & Destructors"
    ''' <summary>
    ''' The base is disposed first, then each part. Clearing the fields makes a second call skip the
    ''' parts.
    ''' </summary>
    Public Overrides Sub Dispose()
        MyBase.Dispose()

        If Not oStartELM Is Nothing Then
            oStartELM.Dispose()
            oStartELM = Nothing
        End If

        If Not oEndELM Is Nothing Then
            oEndELM.Dispose()
            oEndELM = Nothing
        End If
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' CopyFromExisting copies into the parts already created by Me.New, so this instance keeps its
    ''' own start and end objects.
    ''' </summary>
    Public Sub New(ByVal SourceELMParametric As DynamicELMParametric)
        Me.New()
        Me.CopyFromExisting(SourceELMParametric)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The setter replaces the reference itself, so Dispose will dispose whatever object was
    ''' assigned here.
    ''' </summary>
    Public Shadows Property StartELM() As ELMParametric
        Get
            Return oStartELM
        End Get
        Set(ByVal value As ELMParametric)
            oStartELM = value
            Me.OnPropertyChanged("StartELM")
        End Set
    End Property

    Public Shadows Property EndELM() As ELMParametric
        Get
            Return oEndELM
        End Get
        Set(ByVal value As ELMParametric)
            oEndELM = value
            Me.OnPropertyChanged("EndELM")
        End Set
    End Property

    Public Property SpreaderDistance() As Double
        Get
            Return dSpreaderDistance
        End Get
        Set(ByVal value As Double)
            dSpreaderDistance = value
            OnPropertyChanged("SpreaderDistance")
        End Set
    End Property

    ''' <summary>
    ''' Example with the virtual lengths: spreader 100, start 20, end 30 gives a Length of 150. The
    ''' getter never reads MyBase.Length. In the setter, a value of 200 with those parts gives a
    ''' spreader of 150, and only then is the base value stored.
    ''' </summary>
    Public Overrides Property Length() As Double
        Get
            If CalculateFromVirtualLength Then
                Return (SpreaderDistance + Me.StartELM.VirtualLengthReferenceLine.Length + Me.EndELM.VirtualLengthReferenceLine.Length)
            Else
                Return (SpreaderDistance + Me.StartELM.Length + Me.EndELM.Length)
            End If
        End Get
        Set(ByVal value As Double)
            If CalculateFromVirtualLength Then
                Me.SpreaderDistance = (value - Me.StartELM.VirtualLengthReferenceLine.Length - Me.EndELM.VirtualLengthReferenceLine.Length)
            Else
                Me.SpreaderDistance = (value - Me.StartELM.Length - Me.EndELM.Length)
            End If
            MyBase.Length = value
        End Set
    End Property

    Public Property Translated() As Boolean
        Get
            Return bTranslated
        End Get
        Set(ByVal value As Boolean)
            bTranslated = value
            OnPropertyChanged("Translated")
        End Set
    End Property

    Public Property CalculateFromVirtualLength() As Boolean
        Get
            Return bCalculateFromVirtualLength
        End Get
        Set(ByVal value As Boolean)
            bCalculateFromVirtualLength = value
            Me.OnPropertyChanged("CalculateFromVirtualLength")
        End Set
    End Property
#End Region

#Region "Generate Rotated Object"
    ''' <summary>
    ''' Works on a copy, so this object is left unchanged. The copy's start is rotated half a turn
    ''' about its own centre and moved to the origin. The end is placed one start height plus the
    ''' spreader distance below it, then shifted sideways so the leftmost extender points line up.
    ''' </summary>
    Public Function GenerateTranslatedObject() As DynamicELMParametric
        Dim oTranslatedObj As DynamicELMParametric = New DynamicELMParametric()

        ' These sentinels are replaced by any extender point with a smaller X. If a part has no
        ' extender points, its sentinel stays in use in the final shift.
        Dim vFurthestStart As New PointD(Single.MaxValue, Single.MaxValue)
        Dim vFurthestEnd As New PointD(Single.MaxValue, Single.MaxValue)

        oTranslatedObj.CopyFromExisting(Me)

        Dim vRotationPoint As PointD

        ' Rotate Start for Translation
        vRotationPoint = New PointD(Me.StartELM.StartX + Me.StartELM.Width / 2, Me.StartELM.StartY + Me.StartELM.Height / 2)
        ' The pivot is taken from this object's start, which matches the copy's start at this
        ' point because the copy was just made. A rotation of pi about the centre flips the part
        ' in place.
        oTranslatedObj.StartELM.Rotate(vRotationPoint, Math.PI)

        ' Translate Start to Top of Collection
        oTranslatedObj.StartELM.Translate(New PointD(oTranslatedObj.StartELM.StartX, oTranslatedObj.StartELM.StartY), _
         New PointD(0, 0))

        ' Translate End To be just belwo Start Straight Down
        oTranslatedObj.EndELM.Translate(New PointD(oTranslatedObj.EndELM.StartX, oTranslatedObj.EndELM.StartY), _
         New PointD(oTranslatedObj.StartELM.StartX, oTranslatedObj.StartELM.StartY + oTranslatedObj.StartELM.Height + SpreaderDistance))

        ' Find furtherest point from Start 
        For Each kvpPoint As KeyValuePair(Of String, PointD) In oTranslatedObj.StartELM.ExtenderPoints
            ' Keeps the leftmost point. On a tie in X, the first point enumerated wins.
            If kvpPoint.Value.X < vFurthestStart.X Then
                vFurthestStart = New PointD(kvpPoint.Value.X, kvpPoint.Value.Y)
            End If
        Next

        ' Find furtherest point from End
        For Each kvpPoint As KeyValuePair(Of String, PointD) In oTranslatedObj.EndELM.ExtenderPoints
            If kvpPoint.Value.X < vFurthestEnd.X Then
                vFurthestEnd = New PointD(kvpPoint.Value.X, kvpPoint.Value.Y)
            End If
        Next

        ' Moves the end only in X. For example, a start leftmost X of 5 and an end leftmost X of
        ' 12 shift the end by -7.
        oTranslatedObj.EndELM.Translate(vFurthestEnd, New PointD(vFurthestStart.X, vFurthestEnd.Y))

        ' Marks the copy so DrawMeLayers draws it as is instead of laying it out again.
        oTranslatedObj.Translated = True

        Return oTranslatedObj
    End Function

#End Region

#Region "Formatting Functions"

    Public Overrides Sub Rotate(ByVal PivotPoint As PKLibrary.PointD, ByVal Radians As Double)
        ' A zero angle returns early, so the parts, the reference lines and the bounding box are
        ' left untouched.
        If SharedLibrary.MathHelpers.AngleIsZero(Radians, True) Then
            Return
        End If

        Me.StartELM.Rotate(PivotPoint, Radians)
        Me.EndELM.Rotate(PivotPoint, Radians)

        ' This goes through the overridden RotationAngle property, which stores the angle on
        ' EndELM.
        Me.RotationAngle += Radians
        Me.LengthReferenceLine.Rotate(PivotPoint, Radians)
        Me.ThicknessReferenceLine.Rotate(PivotPoint, Radians)
        Me.VirtualLengthReferenceLine.Rotate(PivotPoint, Radians)

        Me.RecalcuatePropertiesFromComponents()
    End Sub

    Public Overrides Sub Translate(ByVal ReferencePoint As PointD, ByVal DestinationPoint As PointD)
        ' Equal points return early, which skips recalculating the bounding box.
        If SharedLibrary.MathHelpers.PointsAreEqual(ReferencePoint, DestinationPoint) Then
            Return
        End If
        Me.StartELM.Translate(ReferencePoint, DestinationPoint)
        Me.EndELM.Translate(ReferencePoint, DestinationPoint)
        Me.LengthReferenceLine.Translate(ReferencePoint, DestinationPoint)
        Me.ThicknessReferenceLine.Translate(ReferencePoint, DestinationPoint)
        Me.VirtualLengthReferenceLine.Translate(ReferencePoint, DestinationPoint)
        Me.RecalcuatePropertiesFromComponents()
    End Sub

    ''' <summary>
    ''' Flips both parts and the length reference line, then rebuilds the bounding box from the
    ''' parts.
    ''' </summary>
    Public Overrides Sub FlipVertically(ByVal ReferencePoint As PKLibrary.PointD)
        Me.StartELM.FlipVertically(ReferencePoint)
        Me.EndELM.FlipVertically(ReferencePoint)
        Me.LengthReferenceLine.FlipVertically(ReferencePoint)
        Me.RecalcuatePropertiesFromComponents()
    End Sub

    Public Overrides Sub FlipHorizontally(ByVal ReferencePoint As PKLibrary.PointD)
        Me.StartELM.FlipHorizontally(ReferencePoint)
        Me.EndELM.FlipHorizontally(ReferencePoint)
        Me.LengthReferenceLine.FlipHorizontally(ReferencePoint)
        Me.RecalcuatePropertiesFromComponents()
    End Sub

#End Region

#Region "Functions"
    ''' <summary>
    ''' The list is built fresh on each read from the start's components followed by the end's.
    ''' Changing the returned list does not change either part.
    ''' </summary>
    Public Overrides Property Components() As List(Of IComponent)
        Get
            Dim oListOfComponents As New System.Collections.Generic.List(Of IComponent)
            oListOfComponents.AddRange(StartELM.Components)
            oListOfComponents.AddRange(EndELM.Components)
            Return oListOfComponents
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of WeltaRia.PKLibrary.IComponent))
            Throw New System.Exception("Cannot Set Components Explicitly for Dynamic ELMs")
        End Set
    End Property

    ''' <summary>
    ''' The angle lives on the end part, and the start part's angle is never consulted.
    ''' </summary>
    Public Overrides Property RotationAngle() As Double
        Get
            Return EndELM.RotationAngle
        End Get
        Set(ByVal value As Double)
            EndELM.RotationAngle = value
            Me.OnPropertyChanged("RotationAngle")
        End Set
    End Property

    Public Overrides ReadOnly Property ELMType() As ELMParametricTypes
        Get
            Return ELMParametricTypes.Dynamic
        End Get
    End Property

    ''' <summary>
    ''' The parts are checked only when the base check passes. If either part is invalid, the result
    ''' is False.
    ''' </summary>
    Public Overrides Function ValidForDrawing() As Boolean
        Dim bValid = MyBase.ValidForDrawing
        If bValid Then
            If Not Me.StartELM.ValidForDrawing Then
                bValid = False
            End If
            If Not Me.EndELM.ValidForDrawing Then
                bValid = False
            End If
        End If
        Return bValid
    End Function

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oAReturnList As New System.Collections.ArrayList

        ' An invalid element yields an empty list rather than Nothing.
        If Not Me.ValidForDrawing Then
            Return oAReturnList
        End If

        Dim oTempELM As DynamicELMParametric
        ' An element that has not been translated gets a new translated copy on every call. That
        ' copy is used only for this draw.
        If Me.Translated Then
            oTempELM = Me
        Else
            oTempELM = Me.GenerateTranslatedObject()
        End If

        If Not oTempELM.ValidForDrawing Then
            Return oAReturnList
        End If

        oAReturnList.AddRange(oTempELM.StartELM.DrawMeLayers(oALLayers))
        oAReturnList.AddRange(oTempELM.EndELM.DrawMeLayers(oALLayers))

        Dim oExtensionsLayer As New RenderControl.Primes.LayerContainer("Extensions")
        For Each kvp As KeyValuePair(Of String, PointD) In oTempELM.StartELM.ExtenderPoints
            ' A line is drawn only for keys present in both parts. Its endpoints come from the
            ' translated copy.
            If Me.EndELM.ExtenderPoints.ContainsKey(kvp.Key) Then
                Dim vStart As PointD = kvp.Value
                Dim vEnd As PointD = oTempELM.EndELM.ExtenderPoints(kvp.Key)
                Dim oExtensionLine As New LineComponent(vStart, vEnd, False)

                For Each oPrime As RenderControl.Primes.ADrawItems In oExtensionLine.GenerateGeneralPrimeList
                    oExtensionsLayer.AddPrime(oPrime)
                Next
            End If
        Next

        ' The Extensions layer is always added last, even when no keys matched and it holds no
        ' lines.
        oAReturnList.Add(oExtensionsLayer)

        Return oAReturnList

    End Function

    ''' <summary>
    ''' Collects the start's connector points, then the end's. Because the result is a list, a key
    ''' found in both parts appears twice.
    ''' </summary>
    Public Overrides Function GetAllConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
        Dim oList As New List(Of KeyValuePair(Of String, PointD))
        For Each kvpPoint As KeyValuePair(Of String, PointD) In Me.StartELM.ConnectorPoints
            oList.Add(kvpPoint)
        Next

        For Each kvpPoint As KeyValuePair(Of String, PointD) In Me.EndELM.ConnectorPoints
            oList.Add(kvpPoint)
        Next

        Return oList
    End Function

    ''' <summary>
    ''' Every connection point is reported as unused, returned in a separate list.
    ''' </summary>
    Public Overrides Function GetAllUnusedConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
        Dim oList As New List(Of KeyValuePair(Of String, PointD))

        oList.AddRange(GetAllConnectionPoints())

        Return oList
    End Function

    ''' <summary>
    ''' The base results are overwritten with the union of the two parts' boxes. Width and Height
    ''' are measured from the StartX and StartY just set, so the order of steps matters. Example: a
    ''' start at X 0 with width 10 and an end at X 4 with width 20 give StartX 0 and Width 24.
    ''' </summary>
    Public Overrides Sub RecalcuatePropertiesFromComponents()
        MyBase.RecalcuatePropertiesFromComponents()
        If StartELM.StartX < EndELM.StartX Then
            Me.StartX = StartELM.StartX
        Else
            Me.StartX = EndELM.StartX
        End If
        If StartELM.StartY < EndELM.StartY Then
            Me.StartY = StartELM.StartY
        Else
            Me.StartY = EndELM.StartY
        End If
        If StartELM.StartX + StartELM.Width > EndELM.StartX + EndELM.Width Then
            Me.Width = StartELM.StartX + StartELM.Width - StartX
        Else
            Me.Width = EndELM.StartX + EndELM.Width - StartX
        End If
        If StartELM.StartY + StartELM.Height > EndELM.StartY + EndELM.Height Then
            Me.Height = StartELM.StartY + StartELM.Height - StartY
        Else
            Me.Height = EndELM.StartY + EndELM.Height - StartY
        End If
    End Sub

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        ' A source that is not a DynamicELMParametric gets only the base copy, and the parts and
        ' settings here are left as they were.
        Dim oSource As DynamicELMParametric = TryCast(SourceObject, DynamicELMParametric)
        If Not oSource Is Nothing Then
            Me.StartELM.CopyFromExisting(oSource.StartELM)
            Me.EndELM.CopyFromExisting(oSource.EndELM)
            Me.SpreaderDistance = oSource.SpreaderDistance
            Me.Translated = oSource.Translated
            Me.CalculateFromVirtualLength = oSource.CalculateFromVirtualLength
        End If
    End Sub

    ''' <summary>
    ''' Returns a blank instance of this type, not a copy of this one.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New DynamicELMParametric
    End Function

#End Region


End Class
