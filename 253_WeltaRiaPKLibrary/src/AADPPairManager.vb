' Pairs two drawing parametrics under one manager. The properties attach each assigned child to
' the manager as its parent. On recalculation the paired shape is fitted along the primary shape's
' vertices, carved against the primary and copied back into the paired object, though only the Top
' pairing method has code. Both children and the pairing method round-trip through XML and are
' reported as child ADPs. A test subclass lays out a right-triangle primary and a casement from
' its own bounds, then relies on the base Top pairing.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports ZALDETIA.SharedLibrary
Imports WeltaRia

Public MustInherit Class AADPPairManager
    Inherits AEUEFParametric

#Region "Members"
    Private oPrimaryADP As AAdvacnedDrawingParametric = Nothing
    Private oPairedADP As AAdvacnedDrawingParametric = Nothing
    Private oPairingMethod As ADPPairingMethods = ADPPairingMethods.NotSpecified
#End Region
#Region "Properties"
    Public Property PrimaryADP() As AAdvacnedDrawingParametric
        Get
            Return oPrimaryADP
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            ' Reassigning the same object does nothing, so no change event fires; the old child's
            ' parent link is cleared before the new one is attached.
            If Not oPrimaryADP Is value Then
                If Not oPrimaryADP Is Nothing Then oPrimaryADP.ParentADP = Nothing
                oPrimaryADP = value
                If Not oPrimaryADP Is Nothing Then oPrimaryADP.ParentADP = Me
                OnPropertyChanged("PrimaryADP")
            End If
        End Set
    End Property
    Public Property PairedADP() As AAdvacnedDrawingParametric
        Get
            Return oPairedADP
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            If Not oPairedADP Is value Then
                If Not oPairedADP Is Nothing Then oPairedADP.ParentADP = Nothing
                oPairedADP = value
                If Not oPairedADP Is Nothing Then oPairedADP.ParentADP = Me
                OnPropertyChanged("PairedADP")
            End If
        End Set
    End Property
    Public Property PairingMethod() As ADPPairingMethods
        Get
            Return oPairingMethod
        End Get
        Set(ByVal value As ADPPairingMethods)
            If oPairingMethod <> value Then
                oPairingMethod = value
                OnPropertyChanged("PairingMethod")
            End If
        End Set
    End Property
#End Region
#Region "OverriddenMethods"
    Public Overrides ReadOnly Property ADPManagerType() As ADPManagerTypes
        Get
            Return ADPManagerTypes.PairManager
        End Get
    End Property
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        'Exit if we do not have the necessry components to recalculate
        If PrimaryADP Is Nothing Or PairedADP Is Nothing Then Exit Sub
        Dim oVerts() As PointD = PrimaryADP.GetAllVerticies
        ' Only Top has a body; Left, Right and Bottom leave the paired ADP as it was.
        Select Case PairingMethod
            Case ADPPairingMethods.Left
            Case ADPPairingMethods.Right
            Case ADPPairingMethods.Top
                'Get The paired GSP
                Dim oGSPPaired As New GeneralShapeParametric(PairedADP)
                Dim oPointA As PointD = DrawingHelpers.GetLeftTopPoint(oVerts)
                Dim oPointB As PointD = DrawingHelpers.GetRightTopPoint(oVerts)
                ' Insets 0.1 from each top corner, e.g. corners at X=0 and X=10 give a span from
                ' 0.1 to 9.9, so the paired width limit is 9.8.
                Dim dblStartXPt As Double = oPointA.X + 0.1
                Dim dblEndXPt As Double = oPointB.X - 0.1
                Dim dblStartYPT As Double = PrimaryADP.StartY + PrimaryADP.Height - 0.1
                Dim dblPairedWidth As Double
                ' Takes the lower Y of the two top corners, minus 0.1; corners at Y=4 and Y=6 give
                ' 3.9.
                If oPointA.Y < oPointB.Y Then
                    dblStartYPT = oPointA.Y - 0.1
                Else
                    dblStartYPT = oPointB.Y - 0.1
                End If
                dblPairedWidth = dblEndXPt - dblStartXPt
                ' Only shrinks to fit; a narrower paired shape keeps its own width. It is
                ' recalculated so its geometry matches the new width before the move.
                If oGSPPaired.Width > dblPairedWidth Then
                    oGSPPaired.Width = dblPairedWidth 'Make sure we don't insert this door where we don't really have much room
                    oGSPPaired.Recalculate()
                End If
                ' Moves the shape's start point onto the inset start point computed above.
                oGSPPaired.Translate(New PointD(oGSPPaired.StartX, oGSPPaired.StartY), New PointD(dblStartXPt, dblStartYPT))
                Dim oCarvedGSP As AAdvacnedDrawingParametric = oGSPPaired.GetCarvedObject(PrimaryADP)
                ' Falls back to the uncarved shape when carving yields nothing or an empty
                ' component list.
                If Not oCarvedGSP Is Nothing AndAlso oCarvedGSP.Components.Count > 0 Then
                    PairedADP.SimpleCopyFromExisting(oCarvedGSP)
                Else
                    PairedADP.SimpleCopyFromExisting(oGSPPaired)
                End If
                ' Passes this manager as the last source with FromParent direction, so the child
                ' knows the change came from its parent.
                PairedADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            Case ADPPairingMethods.Bottom
        End Select
    End Sub
#End Region
#Region "Serialization"
    ''' <summary>
    ''' Base content is written first; each child's own serialization is nested raw inside a named
    ''' element, and the pairing method is stored as an integer attribute.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        If Not PrimaryADP Is Nothing Then
            Writer.WriteStartElement("PrimaryADP")
            Writer.WriteRaw(PrimaryADP.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If Not PairedADP Is Nothing Then
            Writer.WriteStartElement("PairedADP")
            Writer.WriteRaw(PairedADP.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        Writer.WriteStartElement("PairingMethod")
        Writer.WriteAttributeString(SerializationAttributeValue, CInt(PairingMethod).ToString)
        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Handles one node per call; names it does not know go to the base, and error text from the
    ''' base is collected and returned.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim strErrs As String = ""
        Select Case SourceNode.Name
            Case "PrimaryADP"
                ' The child's XML is the first child of the wrapper element, matching how it was
                ' written with WriteRaw.
                PrimaryADP = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
                PrimaryADP.ParentADP = Me
            Case "PairedADP"
                PairedADP = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
                PairedADP.ParentADP = Me
            Case "PairingMethod"
                ' Converts the stored integer back to the enum.
                PairingMethod = CInt(FoundStandardValue)
            Case Else
                strErrs &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return strErrs
    End Function
#End Region
#Region "Methods"
    ''' <summary>
    ''' Returns the base's children first, then the primary and paired ADPs, each followed by its
    ''' own descendants when searching recursively.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oReturnADPs As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        If Not PrimaryADP Is Nothing Then
            oReturnADPs.Add(PrimaryADP)
            If SearchRecursively Then oReturnADPs.AddRange(PrimaryADP.GetChildADPs(SearchRecursively))
        End If
        If Not PairedADP Is Nothing Then
            oReturnADPs.Add(PairedADP)
            If SearchRecursively Then oReturnADPs.AddRange(PairedADP.GetChildADPs(SearchRecursively))
        End If
        Return oReturnADPs.ToArray
    End Function
#End Region
End Class

''' <summary>
''' Adds nothing to the abstract base, giving a pair manager type that can be created directly.
''' </summary>
Public Class GenericADPPairManager
    Inherits AADPPairManager

End Class
Public Class TestADPPairManager
    Inherits AADPPairManager

    ''' <summary>
    ''' Builds a shape primary and a casement paired child, then selects Top so the base
    ''' recalculation fits the casement along the primary's top edge.
    ''' </summary>
    Public Sub New()
        Me.PrimaryADP = New GeneralShapeParametric
        Me.PairedADP = New CasementParametric
        Me.PairedADP.CreateChildADPs()
        PairingMethod = ADPPairingMethods.Top
    End Sub

    ''' <summary>
    ''' The primary is recalculated first so its vertices are current when the base Top logic reads
    ''' them. E.g. a manager 20 wide and 10 high gives a 20 by 5 primary and a paired shape 5 wide
    ''' by 10 high before fitting.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        Me.PrimaryADP.Shape = ExtendedShapes.RightTriangle
        Me.PrimaryADP.StartX = Me.StartX
        Me.PrimaryADP.StartY = Me.StartY
        Me.PrimaryADP.Width = Me.Width
        Me.PrimaryADP.Height = Me.Height / 2
        Me.PrimaryADP.Facing = FacingTypes.BackFacing
        Me.PrimaryADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

        Me.PairedADP.Shape = ExtendedShapes.Rectangle
        Me.PairedADP.StartX = Me.StartX
        Me.PairedADP.StartY = Me.StartY
        ' Width 5 is only a starting value; the base recalculation narrows it if the primary's top
        ' span is smaller.
        Me.PairedADP.Width = 5
        Me.PairedADP.Height = Me.Height

        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' Raised after the base pairing so listeners see the fitted paired shape; window syncing
        ' runs only when syncing is enabled.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        If Me.SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub
    ''' <summary>
    ''' Draws only the two children, the primary's layers listed before the paired one's, passing
    ''' the same layer list to both.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturn As New System.Collections.ArrayList
        oReturn.AddRange(Me.PrimaryADP.DrawMeLayers(oALLayers))
        oReturn.AddRange(Me.PairedADP.DrawMeLayers(oALLayers))
        Return oReturn
    End Function
End Class
