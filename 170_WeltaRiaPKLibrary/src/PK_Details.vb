#Region " ADP Detail Additions "

''' <summary>
''' ADP detail class of offseted drawing detail. Allows for different Offsets per detail.
''' </summary>
Public Class OffsettedDrawingDetail : Inherits AADPDrawingDetail

#Region " Declarations "
    ''' <summary>
    ''' Each detail owns its own offset settings, so several details on the same target can draw
    ''' different offsets. The parameterless constructor fills this field, so Offsets starts
    ''' non-null.
    ''' </summary>
    Private oOffsets As OffsetSettings
#End Region

#Region " Constructors "
    Public Sub New()
        oOffsets = New OffsetSettings()
    End Sub
    ''' <summary>
    ''' Chains to the default constructor first, then replaces the fresh OffsetSettings through the
    ''' property, which raises an Offsets change because the instance differs.
    ''' </summary>
    Public Sub New(ByVal NewOffset As OffsetSettings)
        Me.New()
        Me.Offsets = NewOffset
    End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Returns the base detail's layers followed by an offset outline. The target ADP builds the
    ''' outline from this detail's Offsets, the result is copied into a new shape, and that copy is
    ''' drawn with this detail's DrawingSettings.
    ''' </summary>
    Public Overrides Function DrawMe(ByVal TargetADP As AAdvacnedDrawingParametric) As System.Collections.ArrayList
        ' Building a new ArrayList from the base result lets layers be appended without adding to
        ' the list the base returned.
        Dim myLayers As New Collections.ArrayList(MyBase.DrawMe(TargetADP))
        Dim myOffsetSeperateShape As New GeneralShapeParametric
        Dim myOffsetsShape As GeneralShapeParametric = TargetADP.GenerateOffsetShape(Me.Offsets)

        ' Drawing settings are applied below to this separate shape, not to the shape
        ' GenerateOffsetShape returned.
        myOffsetSeperateShape.SimpleCopyFromExisting(myOffsetsShape)

        If IsNothing(myOffsetSeperateShape) = False Then
            myOffsetSeperateShape.DrawingSettings.CopyFromExisting(Me.DrawingSettings)
            myLayers.AddRange(myOffsetSeperateShape.DrawMeLayers())
        End If

        Return myLayers
    End Function
#End Region

#Region " Public Properties "
    Public Property Offsets() As OffsetSettings
        Get
            Return oOffsets
        End Get
        Set(ByVal Value As OffsetSettings)
            ' This is a reference comparison. Assigning the same instance does nothing and raises
            ' no notification, but a different instance with equal contents still counts as a
            ' change.
            If Me.oOffsets IsNot Value Then
                Me.oOffsets = Value
                OnPropertyChanged("Offsets")
            End If
        End Set
    End Property
#End Region

#Region " Protected Methods "
#If Not SILVERLIGHT Then
    ''' <summary>
    ''' Writes the base content first. Then, when Offsets is set, it writes an Offsets element whose
    ''' inner markup is the settings' own serialization, inserted verbatim by WriteRaw.
    ''' LoadCustomSerialization reads that element back.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        If IsNothing(Me.Offsets) = False Then
            Writer.WriteStartElement("Offsets")
            Writer.WriteRaw(Me.Offsets.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
    End Sub
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim myOutput As String = ""

        Select Case SourceNode.Name

            ' A fresh OffsetSettings replaces the current one and is filled from the first child
            ' of the Offsets element, the block AppendCustomSerialization wrapped inside it. Any
            ' text LoadSerialization returns is passed on in the result.
            Case "Offsets"
                Me.Offsets = New OffsetSettings
                myOutput &= Me.Offsets.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)

            ' Every other node name is handed to the base class, so its own elements still load.
            Case Else
                myOutput &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select

        Return myOutput
    End Function
#End If
#End Region

End Class

''' <summary>
''' ADP detail class of locked drawing with no drawing of components. Only has a Locked Text in the center.
''' </summary>
Public Class LockedDrawingDetail : Inherits AADPDrawingDetail

#Region " Public Methods "
    ''' <summary>
    ''' Adds, after whatever the base draws, one layer named Locked Detail. It holds only the text
    ''' Locked in white Arial at size 10, placed at the target's StartX and StartY.
    ''' </summary>
    Public Overrides Function DrawMe(ByVal TargetADP As AAdvacnedDrawingParametric) As System.Collections.ArrayList
        Dim myLayers As New Collections.ArrayList(MyBase.DrawMe(TargetADP))
        Dim myLayer As New DorroTo.RenderControl.Primes.LayerContainer("Locked Detail")

        myLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawText(TargetADP.StartX, TargetADP.StartY, 10, Drawing.Color.White, "Locked", "Arial", 0, 0))

        myLayers.Add(myLayer)

        Return myLayers
    End Function
#End Region

End Class

''' <summary>
''' Settings class for the component pairing class.
''' </summary>
Public Class ComponentPairingDetailOptions

#Region " Declarations "
    ''' <summary>
    ''' A location's position in this list is its rank in ComponentPairingDetail.DrawMe, and a
    ''' location missing from the list ranks -1 through IndexOf. The list starts empty, and callers
    ''' fill it through the read-only property, which hands out the list itself.
    ''' </summary>
    Private oLocationSplittingOrder As New Generic.List(Of ComponentLocations)
    ''' <summary>
    ''' Standard is the only method ComponentPairingDetail.DrawMe acts on. For any other value that
    ''' method returns only the base layers.
    ''' </summary>
    Private oPairingMethod As ComponentPairingDetailPairingMethods = ComponentPairingDetailPairingMethods.Standard
#End Region

#Region " Public Properties "
    Public ReadOnly Property LocationSplittingOrder() As Generic.List(Of ComponentLocations)
        Get
            Return Me.oLocationSplittingOrder
        End Get
    End Property
    Public Property PairingMethod() As ComponentPairingDetailPairingMethods
        Get
            Return Me.oPairingMethod
        End Get
        Set(ByVal Value As ComponentPairingDetailPairingMethods)
            If Me.oPairingMethod <> Value Then
                Me.oPairingMethod = Value
            End If
        End Set
    End Property
#End Region

End Class
''' <summary>
''' ADP Detail used to pair two ADPs components together seals furher drawings the enclosed shape's edges that fall within the paired ADP's enclosed shape. 
''' </summary>
Public Class ComponentPairingDetail : Inherits AADPDrawingDetail

#Region " Declarations "
    ''' <summary>
    ''' The paired ADP is either set directly or resolved later from oPairedADPID in
    ''' RegisterReferences. While it is Nothing, DrawMe adds no pairing lines.
    ''' </summary>
    Private oPairedADP As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' Holds an ID read from XML until RegisterReferences can match it to an ADP. Once PairedADP is
    ''' set, PairedADPID reports that ADP's ID instead of this field.
    ''' </summary>
    Private oPairedADPID As Guid = Guid.Empty
    Private oPairingOption As New ComponentPairingDetailOptions
#End Region

#Region " Constructors "
    Public Sub New()
    End Sub
    Public Sub New(ByVal NewPairedADP As AAdvacnedDrawingParametric)
        Me.New()
        Me.PairedADP = NewPairedADP
    End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Turns a loaded PairedADPID into the ADP with that ID in Settings.ADPs, keeping the first
    ''' match. It runs only when no ADP is attached yet and an ID exists. If nothing matches,
    ''' PairedADP stays Nothing and DrawMe adds no break lines.
    ''' </summary>
    Public Overrides Sub RegisterReferences(ByVal Settings As ADPRegisterReferencesSettings)
        MyBase.RegisterReferences(Settings)

        If IsNothing(Me.PairedADP) = True AndAlso Me.PairedADPID <> Guid.Empty Then
            For Each myADP As AAdvacnedDrawingParametric In Settings.ADPs
                If myADP.ID = Me.PairedADPID Then
                    Me.PairedADP = myADP
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' For each line of the paired ADP, compares the rank of its location in LocationSplittingOrder
    ''' with the ranks of its two neighbours, wrapping around the component list. Where the line
    ''' outranks a neighbour, it is extended 5000 units past the shared end and the extension is cut
    ''' where it meets the target ADP's components. All such segments are drawn together as one open
    ''' shape.
    ''' </summary>
    Public Overrides Function DrawMe(ByVal TargetADP As AAdvacnedDrawingParametric) As System.Collections.ArrayList
        Dim myLayers As New Collections.ArrayList(MyBase.DrawMe(TargetADP))

        'Sort the components based on order if a paired shape is available
        If IsNothing(Me.PairedADP) = False Then
            Dim myPointsBreakingUp As New Generic.List(Of IComponent)

            Select Case Me.PairingOptions.PairingMethod
                Case ComponentPairingDetailPairingMethods.Standard
                    For myIndex As Integer = 0 To Me.PairedADP.Components.Count - 1
                        Dim myComponent As IComponent = Nothing
                        Dim myComponentBefore As IComponent = Nothing
                        Dim myComponentAfter As IComponent = Nothing
                        Dim myThisComponentOrder As Integer = -1
                        Dim myBeforeComponentOrder As Integer = -1
                        Dim myAfterComponentOrder As Integer = -1

                        myComponent = Me.PairedADP.Components(myIndex)
                        ' Index 0 takes the last component as its predecessor, and the last index
                        ' takes the first as its successor, so the paired components are walked as
                        ' a ring.
                        If myIndex = 0 Then
                            myComponentBefore = Me.PairedADP.Components(Me.PairedADP.Components.Count - 1)
                        Else
                            myComponentBefore = Me.PairedADP.Components(myIndex - 1)
                        End If
                        If myIndex = Me.PairedADP.Components.Count - 1 Then
                            myComponentAfter = Me.PairedADP.Components(0)
                        Else
                            myComponentAfter = Me.PairedADP.Components(myIndex + 1)
                        End If

                        'Calculate split order
                        myThisComponentOrder = Me.PairingOptions.LocationSplittingOrder.IndexOf(myComponent.ComponentLocation)
                        ' With order [A, B], a B line that follows an A line ranks 1 against 0 and
                        ' is extended backwards. A location absent from the list ranks -1 and so
                        ' never outranks a neighbour.
                        myBeforeComponentOrder = Me.PairingOptions.LocationSplittingOrder.IndexOf(myComponentBefore.ComponentLocation)
                        myAfterComponentOrder = Me.PairingOptions.LocationSplittingOrder.IndexOf(myComponentAfter.ComponentLocation)

                        'If not part of the same split seek to break down
                        If myThisComponentOrder > myBeforeComponentOrder Then

                            'Then split this line with the edge of the Target ADP
                            Select Case myComponent.ComponentType
                                ' Only line components are extended; other component types never
                                ' add a break segment.
                                Case ComponentTypes.Line
                                    Dim myLine As LineComponent = DirectCast(myComponent, LineComponent)
                                    Dim myVector As New VectorComponent()
                                    ' The vector runs from EndPoint to StartPoint, so the probe
                                    ' leaves StartPoint moving away from the line. For a line
                                    ' (0,0)→(10,0), the probe runs (0,0)→(-5000,0).
                                    myVector.GenerateFromStartPointEndPoint(myLine.EndPoint, myLine.StartPoint)
                                    myVector.Magnitude = 5000

                                    Dim myComponentLine As New LineComponent()
                                    myComponentLine.StartPoint = myLine.StartPoint
                                    myComponentLine.EndPoint = myVector.GetDestinationPoint(myLine.StartPoint)

                                    Dim myIntersectionPoints As Generic.List(Of PointD) _
                                    = myComponentLine.GetIntersectionPoints(TargetADP.Components.ToArray)

                                    Dim myIntersectionPoint As PointD = PointD.Empty

                                    ' The hit is used only when exactly one intersection is found.
                                    ' Zero or several leave it at PointD.Empty, and nothing is
                                    ' added.
                                    If myIntersectionPoints.Count <= 1 AndAlso myIntersectionPoints.Count > 0 Then
                                        myIntersectionPoint = myIntersectionPoints.Item(0)
                                    End If

                                    If myIntersectionPoint <> PointD.Empty Then
                                        myPointsBreakingUp.Add(New LineComponent(myLine.StartPoint, myIntersectionPoint))
                                    End If
                            End Select
                        End If

                        ' Runs the same test against the following component, extending forward
                        ' from EndPoint instead.
                        If myThisComponentOrder > myAfterComponentOrder Then

                            'Then split this line with the edge of the Target ADP
                            Select Case myComponent.ComponentType
                                Case ComponentTypes.Line
                                    Dim myLine As LineComponent = DirectCast(myComponent, LineComponent)
                                    Dim myVector As New VectorComponent()
                                    ' Here the direction is StartPoint to EndPoint, so the probe
                                    ' continues the line beyond EndPoint. For (0,0)→(10,0), it
                                    ' runs (10,0)→(5010,0).
                                    myVector.GenerateFromStartPointEndPoint(myLine.StartPoint, myLine.EndPoint)
                                    myVector.Magnitude = 5000

                                    Dim myComponentLine As New LineComponent()
                                    myComponentLine.StartPoint = myLine.EndPoint
                                    myComponentLine.EndPoint = myVector.GetDestinationPoint(myLine.EndPoint)

                                    Dim myIntersectionPoints As Generic.List(Of PointD) _
                                    = myComponentLine.GetIntersectionPoints(TargetADP.Components.ToArray)

                                    Dim myIntersectionPoint As PointD = PointD.Empty

                                    If myIntersectionPoints.Count <= 1 AndAlso myIntersectionPoints.Count > 0 Then
                                        myIntersectionPoint = myIntersectionPoints.Item(0)
                                    End If

                                    If myIntersectionPoint <> PointD.Empty Then
                                        myPointsBreakingUp.Add(New LineComponent(myLine.EndPoint, myIntersectionPoint))
                                    End If
                            End Select
                        End If
                    Next
            End Select

            If myPointsBreakingUp.Count > 0 Then
                'Draw set of components representing breaks
                Dim myGeneratedShape As New GeneralShapeParametric()
                ' The break segments are kept as one non-closed shape with this detail's drawing
                ' settings and drawn after the base layers.
                myGeneratedShape.Components.AddRange(myPointsBreakingUp)
                myGeneratedShape.DrawingSettings.CopyFromExisting(Me.DrawingSettings)
                myGeneratedShape.CloseShape = False
                myLayers.AddRange(myGeneratedShape.DrawMeLayers())
            End If

        End If


        Return myLayers
    End Function
#End Region

#Region " Public Properties "
    Public Property PairedADP() As AAdvacnedDrawingParametric
        Get
            Return oPairedADP
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            If Me.oPairedADP IsNot Value Then
                Me.oPairedADP = Value
                OnPropertyChanged("PairedADP")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The getter prefers the attached ADP's ID, so the stored ID is ignored once PairedADP is set.
    ''' The setter is protected and only changes the stored ID, which loading uses.
    ''' </summary>
    Public Property PairedADPID() As Guid
        Get
            If IsNothing(Me.PairedADP) = True Then
                Return Me.oPairedADPID
            Else
                Return Me.PairedADP.ID
            End If
        End Get
        Protected Set(ByVal Value As Guid)
            If Me.oPairedADPID <> Value Then
                Me.oPairedADPID = Value
                OnPropertyChanged("PairedADPID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the pairing options used in generating detail with a paired ADP.
    ''' </summary>
    Public Property PairingOptions() As ComponentPairingDetailOptions
        Get
            Return Me.oPairingOption
        End Get
        Set(ByVal value As ComponentPairingDetailOptions)
            If Me.oPairingOption IsNot value Then
                Me.oPairingOption = value
                OnPropertyChanged("PairingOptions")
            End If
        End Set
    End Property

#End Region

#Region " Protected Methods "
#If Not SILVERLIGHT Then
    ''' <summary>
    ''' Writes PairedADPID as a Value attribute. It then writes PairingOptions with the method as
    ''' its integer value and LocationSplittingOrder as one Location element per entry in list
    ''' order, so the ranks survive a round trip.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        ' A loaded ID that was never resolved is written back as it was read.
        If IsNothing(Me.PairedADP) = False OrElse Me.PairedADPID <> Guid.Empty Then
            Writer.WriteStartElement("PairedADPID")
            Writer.WriteAttributeString("Value", Me.PairedADPID.ToString())
            Writer.WriteEndElement()
        End If

        If IsNothing(Me.PairingOptions) = False Then
            Writer.WriteStartElement("PairingOptions")
            Writer.WriteAttributeString("PairingMethod", CInt(Me.PairingOptions.PairingMethod).ToString())
            Writer.WriteStartElement("LocationSplittingOrder")
            For Each myLocation As ComponentLocations In Me.PairingOptions.LocationSplittingOrder
                Writer.WriteStartElement("Location")
                Writer.WriteAttributeString("Value", CInt(myLocation).ToString())
                Writer.WriteEndElement()
            Next
            Writer.WriteEndElement()
            Writer.WriteEndElement()
        End If
    End Sub
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim myOutput As String = ""

        Select Case SourceNode.Name

            Case "PairedADPID"
                ' The Guid is parsed from FoundStandardValue, which the caller supplies, rather
                ' than read from this node. A string that is not a valid Guid makes the Guid
                ' constructor throw.
                Me.PairedADPID = New Guid(FoundStandardValue)

            Case "PairingOptions"
                ' The options are rebuilt from scratch, so any location order held before the load
                ' is discarded.
                Me.PairingOptions = New ComponentPairingDetailOptions()
                For Each myAttribute As Xml.XmlAttribute In SourceNode.Attributes
                    Select Case myAttribute.Name
                        Case "PairingMethod"
                            Me.PairingOptions.PairingMethod = CType(CInt(myAttribute.Value), ComponentPairingDetailPairingMethods)
                    End Select
                    ' This child scan sits inside the attribute loop and so runs once per
                    ' attribute. Clearing the list before refilling keeps repeated runs from
                    ' duplicating locations.
                    For Each myChildNode As Xml.XmlNode In SourceNode.ChildNodes
                        Select Case myChildNode.Name
                            Case "LocationSplittingOrder"
                                Me.PairingOptions.LocationSplittingOrder.Clear()
                                For Each myGrandChildNode As Xml.XmlNode In myChildNode.ChildNodes
                                    Dim myValueAttrib As Xml.XmlAttribute = myGrandChildNode.Attributes("Value")
                                    ' Location elements without a Value attribute are skipped. The
                                    ' integer is cast straight to ComponentLocations with no range
                                    ' check.
                                    If IsNothing(myValueAttrib) = False Then
                                        Me.PairingOptions.LocationSplittingOrder.Add(CType(CInt(myValueAttrib.Value), ComponentLocations))
                                    End If
                                Next
                        End Select
                    Next
                Next

            Case Else
                myOutput &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select

        Return myOutput
    End Function
#End If
#End Region

End Class

#End Region
