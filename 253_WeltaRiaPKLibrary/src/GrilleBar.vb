' Turns a source grille bar into a parametric drawing object built from line and arc components.
' It records how many of the bar's ends touch, and it saves the two enum properties through the
' base class's XML serialization hooks. LoadFromGrilleBar runs its steps in a fixed order: it
' clears the components, rebuilds them from the source segments, sorts them clockwise, assigns
' their locations and then recalculates the derived properties. HasBarChanged compares two such
' objects one component at a time by index, so it depends on both lists having been built and
' sorted the same way. GenericGrilleBarParametric is the concrete type, and it also requires a
' valid shape before it recalculates.
Imports System.Xml
Imports WeltaRia.GrilleBarTypes

Public MustInherit Class AGrilleBarParametric
    Inherits AEUEFParametric

#Region "Constructor"
    Public Sub New()
        MyBase.New()

        'the fill style is set here by default because the grillbar class
        'does not override this property and puts any unfilled savegents in the
        'drawing dataset... resulting in a trim failing on adjacent seg ids
        'other than 0-1
        Me.FillStyle = DorroTo.RenderControl.Primes.PrimeFill.Fill
    End Sub
#End Region

#Region "Class Interface"

#Region "Types"

    ''' <summary>
    ''' AppendCustomSerialization stores these values as integers, so renumbering a member changes
    ''' how previously saved bars load back.
    ''' </summary>
    <CLSCompliant(True), Serializable()> _
    Public Enum GrilleBarBisectionTypes
        ''' <summary>The Grille Bar has not been assigned a type.</summary>
        NotSpecified = 0
        ''' <summary>Both ends of the Grille Bar Touch (Full Bisection).</summary>
        FullBisection = 1
        ''' <summary>One end of the Grille Bar Touches. (Partial Bisection).</summary>
        PartialBisection = 2
        ''' <summary>Neither end of the Grille Bar Touches. (No Bisection).</summary>
        NoBisection = 3
    End Enum

#End Region

#Region "Properties"

    ''' <summary>
    ''' Starts as NotSpecified until LoadFromGrilleBar or deserialization sets it; LoadFromGrilleBar
    ''' always leaves one of the three other values.
    ''' </summary>
    Private oBisectionType As GrilleBarBisectionTypes = GrilleBarBisectionTypes.NotSpecified
    Private m_eGrilleBarType As GrilleBarTypes = GrilleBarTypes.NotSpecified


    ''' <summary>
    ''' The setter raises PropertyChanged only when the value really changes, so assigning the same
    ''' value again during a reload is silent.
    ''' </summary>
    Public Property BisectionType() As GrilleBarBisectionTypes
        Get
            Return Me.oBisectionType
        End Get
        Set(ByVal Value As GrilleBarBisectionTypes)
            If Me.oBisectionType <> Value Then
                Me.oBisectionType = Value

                Me.OnPropertyChanged("BisectionType")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Like BisectionType, this notifies only on an actual change; it stays NotSpecified when a
    ''' loaded document has no GrilleBarType element.
    ''' </summary>
    Public Property GrilleBarType() As GrilleBarTypes
        Get
            Return Me.m_eGrilleBarType
        End Get
        Set(ByVal value As GrilleBarTypes)
            If Me.m_eGrilleBarType <> value Then
                Me.m_eGrilleBarType = value

                Me.OnPropertyChanged("GrilleBarType")
            End If
        End Set
    End Property


#End Region

#Region "Methods"

    ''' <summary>
    ''' Replaces every existing component with ones built from SourceBar's segments, so nothing from
    ''' an earlier load survives. Segments that are neither lines nor radii are skipped. The
    ''' function always returns True.
    ''' </summary>
    Public Overridable Function LoadFromGrilleBar(ByVal SourceBar As GrilleBar) As Boolean
        Me.Components.Clear()

        ' added so that the grillbar type is copied
        Me.GrilleBarType = SourceBar.GrilleBarType
        ' Touch flags map to a bisection type: both True gives FullBisection, exactly one True
        ' (for example StartTouch True and EndTouch False) gives PartialBisection, and neither
        ' gives NoBisection.
        If SourceBar.StartTouch And SourceBar.EndTouch Then
            Me.BisectionType = GrilleBarBisectionTypes.FullBisection
        ElseIf SourceBar.StartTouch Or SourceBar.EndTouch Then
            Me.BisectionType = GrilleBarBisectionTypes.PartialBisection
        Else
            Me.BisectionType = GrilleBarBisectionTypes.NoBisection
        End If

        'Next convert the leftsegs and rightsegs
        Dim oLoopComp As IComponent
        For Each oLoopSeg As ParadigmPlus.ISegment In SourceBar.GrilleBarSegments
            ' Cleared on each pass so an unsupported segment type leaves it Nothing, and the
            ' previous segment's component is not added twice.
            oLoopComp = Nothing
            Select Case oLoopSeg.SegmentType
                Case WeltaRia.SegmentTypes.Line
                    oLoopComp = New LineComponent(CType(oLoopSeg, LineSegment))
                Case SegmentTypes.Radius
                    oLoopComp = New RadiusComponent(CType(oLoopSeg, RadiusSegment), True)
            End Select

            If Not IsNothing(oLoopComp) Then
                Me.Components.Add(oLoopComp)
            End If
        Next

        'Next sort these components
        Me.SortComponentsClockwise()

        ' Runs after the clockwise sort, so locations are assigned over the sorted order. Two bars
        ' built from the same segments then also line up index by index in HasBarChanged.
        SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(Me.Components)

        ' Derived properties are recalculated last, once the component list is final.
        Me.RecalcuatePropertiesFromComponents()

        Return True

    End Function

    ''' <summary>
    ''' Runs the base recalculation first, then raises Recalculated, then asks for a window sync
    ''' only when syncing is enabled. Listeners therefore always see the state after recalculation.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If Me.SyncingEnabled Then
            Me.OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    Public Overrides Sub AppendCustomSerialization(ByVal Writer As XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement("BisectionType")
        ' BisectionType is always written, even NotSpecified as 0.
        Writer.WriteAttributeString(SerializationAttributeValue, CInt(Me.BisectionType).ToString)
        Writer.WriteEndElement()

        ' GrilleBarType is omitted when NotSpecified; on load the missing element leaves the field
        ' at its NotSpecified default.
        If Me.GrilleBarType <> GrilleBarTypes.NotSpecified Then
            Writer.WriteStartElement("GrilleBarType")
            Writer.WriteAttributeString(SerializationAttributeValue, CInt(Me.GrilleBarType).ToString)
            Writer.WriteEndElement()
        End If

    End Sub

    ''' <summary>
    ''' Handles the two elements written by AppendCustomSerialization and hands any other node to
    ''' the base, collecting its alert text. CInt throws if the stored text is not numeric. The enum
    ''' cast does not check membership, so a stored 7 gives an undefined enum value.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim oStandardAlerts As String = ""

        Select Case SourceNode.Name
            Case "BisectionType"
                Me.BisectionType = CType(CInt(FoundStandardValue), GrilleBarBisectionTypes)
            Case "GrilleBarType"
                Me.GrilleBarType = CType(CInt(FoundStandardValue), GrilleBarTypes)
            Case Else
                oStandardAlerts &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return oStandardAlerts

    End Function

    ''' <summary>
    ''' Checks to see if the bar has changed from a given passed bar instance. i.e. position.
    ''' </summary>
    ''' <param name="compareTo">Other grillebar instance to compare to.</param>
    ''' <remarks></remarks>
    Public Function HasBarChanged(ByVal compareTo As AGrilleBarParametric) As Boolean

        ' Cheap property checks come first, before walking any components.
        If Me.BisectionType <> compareTo.BisectionType OrElse Me.GrilleBarType <> compareTo.GrilleBarType Then Return True

        ' A count mismatch means the bar changed. Equal counts also keep the index loop below in
        ' range for compareTo.
        If Me.Components.Count <> compareTo.Components.Count Then Return True

        Dim index As Integer = 0

        ' Pairs are compared at the same index, so the same segments in a different order count as
        ' a change.
        For index = 0 To Me.Components.Count - 1
            If Me.Components(index).ComponentType <> compareTo.Components(index).ComponentType Then
                Return True 'Component type has changed.
            End If

            Select Case Me.Components(index).ComponentType
                Case ComponentTypes.Line
                    Dim paramLineComponent As LineComponent = TryCast(Me.Components(index), LineComponent)
                    Dim compareLineComponent As LineComponent = TryCast(compareTo.Components(index), LineComponent)
                    If Not SharedLibrary.MathHelpers.PointsAreEqual(paramLineComponent.StartPoint, compareLineComponent.StartPoint) Then Return True
                    If Not SharedLibrary.MathHelpers.PointsAreEqual(paramLineComponent.EndPoint, compareLineComponent.EndPoint) Then Return True
                Case ComponentTypes.Radius
                    Dim paramRadiusComponent As RadiusComponent = TryCast(Me.Components(index), RadiusComponent)
                    Dim compareRadiusComponent As RadiusComponent = TryCast(compareTo.Components(index), RadiusComponent)
                    ' A radius counts as changed at a difference of 0.001 or more, and each angle
                    ' at 0.0001 or more. For example, radii 10.0 and 10.0005 match, but 10.0 and
                    ' 10.001 differ.
                    If Not SharedLibrary.MathHelpers.PointsAreEqual(paramRadiusComponent.CenterPoint, compareRadiusComponent.CenterPoint) Then Return True
                    'to check for radius change
                    If Math.Abs(paramRadiusComponent.Radius - compareRadiusComponent.Radius) >= 0.001 Then Return True
                    'to check for start and end angle changed
                    If Math.Abs(paramRadiusComponent.StartAngle - compareRadiusComponent.StartAngle) >= 0.0001 Then Return True
                    If Math.Abs(paramRadiusComponent.EndAngle - compareRadiusComponent.EndAngle) >= 0.0001 Then Return True
                ' Any other component type is reported as changed, because there is no comparison
                ' for it.
                Case Else
                    Return True
            End Select
        Next

        ' Reached only when every component pair matched within the tolerances.
        Return False

    End Function


#End Region

#End Region

End Class

<Serializable()> _
Public Class GenericGrilleBarParametric
    Inherits AGrilleBarParametric
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' The base check runs first; the shape check runs only if the base check passes, and both must
    ''' succeed.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If MyBase.IsValidToRecalculate = False Then
            Return False
        End If

        If Me.IsShapeValidToRecalculate Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
