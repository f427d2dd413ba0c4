' Wraps a list of child line and arc components as one filled region shape that can be built from
' render primitives, turned back into a render primitive and stored as XML. Each constructor turns
' its source into LineComponent and RadiusComponent children held in Components. Geometric
' operations such as flips, rotation and translation go to each child in turn, and GeneratePrime
' walks the same list to rebuild a DrawRegion. Copying, cloning and transformation make a new
' RegionComponent whose child list is separate from the original's, while serialization writes a
' Color element followed by each child's own XML.
Imports ZALDETIA.CommonLibrary
Imports DorroTo
Imports System.Xml


Public Class RegionComponent
	Inherits ASerializableADP
   Implements IComponent

#Region " Public User Defined Classes & Enumerations "

#End Region

#Region " Public Interface Definitions "

#End Region

#Region " Public Constants "

#End Region

#Region " Protected Structures, Enumerations or Types "

#End Region

   ''' <summary>
   ''' Identifier copied by Copy and exposed through ID; nothing in this class reads it.
   ''' </summary>
   Private strID As String = String.Empty

   ''' <summary>
   ''' Child components in the order they were added; GeneratePrime, GetAllPoints and
   ''' GetSerialization all keep this order.
   ''' </summary>
   Private oComponents As List(Of IComponent) = New List(Of IComponent)
   ''' <summary>
   ''' Defaults to white, so the constructor taking only an ArrayList colours every child it creates
   ''' white.
   ''' </summary>
   Private oFillColor As Color = Color.White
   Private oComponentLocation As ComponentLocations

   ''' <summary>
   ''' Passed to the DrawRegion made by GeneratePrime and copied by Copy.
   ''' </summary>
   Private bKeepColorWhenSelected As Boolean = False

#Region " Constructors and Overrides "
   Public Sub New()
     ' Nothing to do here
   End Sub

   ''' <summary>
   ''' Takes its location from the segment's orientation via
   ''' LineComponent.GetComponentLocationFromCompSegOrientation; no children are created.
   ''' </summary>
   Public Sub New(ByVal SourceCompSeg As CompSegment)
     ' Put any initialization logic in here
     Me.New()

     StartPoint = New PointD(SourceCompSeg.StartPoint.X, SourceCompSeg.StartPoint.Y)
     EndPoint = New PointD(SourceCompSeg.EndPoint.X, SourceCompSeg.EndPoint.Y)

     ComponentLocation = LineComponent.GetComponentLocationFromCompSegOrientation(SourceCompSeg.Orientation)
   End Sub

   ''' <summary>
   ''' The list may hold DrawRegion items, bare region lines or arcs, or ready-made components.
   ''' Items inside a RegionItem are unwrapped first. Lines and arcs become new child components in
   ''' the current FillColor, which is still white here. Any other entry is kept only if it
   ''' implements IComponent, and anything else is skipped without error.
   ''' </summary>
   Public Sub New(ByVal newComponents As ArrayList)
       ' Put any initialization logic in here
       Me.New()

       For Each newComponent In newComponents
           Dim oItem As Object = newComponent
           ' Unwrapping lets the type test below see the inner RegionLine or RegionArc rather than
           ' the wrapper.
           If TypeOf oItem Is DorroTo.RenderControl.Primes.DrawRegion.RegionItem Then
               oItem = CType(oItem, DorroTo.RenderControl.Primes.DrawRegion.RegionItem).Item
           End If
           ' Matches exact runtime types, so a subclass of RegionLine or RegionArc falls through
           ' to the Case Else branch.
           Select Case oItem.GetType()
               Case GetType(DorroTo.RenderControl.Primes.DrawRegion.RegionLine)
                   Dim RegionLine As DorroTo.RenderControl.Primes.DrawRegion.RegionLine = CType(oItem, DorroTo.RenderControl.Primes.DrawRegion.RegionLine)

                   ' The last argument is False for every line this class creates.
                   Dim NewLC As New LineComponent(New PointD(RegionLine.X1, RegionLine.Y1), New PointD(RegionLine.X2, RegionLine.Y2), Me.FillColor.ToArgb, False)
                   Me.Components.Add(NewLC)

               Case GetType(DorroTo.RenderControl.Primes.DrawRegion.RegionArc)
                   Dim RegionArc As DorroTo.RenderControl.Primes.DrawRegion.RegionArc = CType(oItem, DorroTo.RenderControl.Primes.DrawRegion.RegionArc)

                   Dim NewRC As New RadiusComponent(RegionArc.Radius, New PointD(RegionArc.CenterX, RegionArc.CenterY), RegionArc.StartAngle, RegionArc.EndAngle, Me.FillColor.ToArgb)
                   Me.Components.Add(NewRC)

               Case Else
                   ' Tests the original list entry, not the unwrapped item, so a RegionItem whose
                   ' inner item is neither a line nor an arc adds nothing unless the wrapper
                   ' itself implements IComponent.
                   Dim NewComp As IComponent = TryCast(newComponent, IComponent)
                   If Not NewComp Is Nothing Then
                       Me.Components.Add(NewComp)
                   End If
           End Select
       Next newComponent
   End Sub

   ''' <summary>
   ''' Works like the ArrayList-only constructor, except that the ARGB integer becomes FillColor
   ''' before the loop, so every created line and arc takes that colour.
   ''' </summary>
   Public Sub New(ByVal newComponents As ArrayList, ByVal newColor As Integer)
       ' Put any initialization logic in here
       Me.New()

       Me.FillColor = Color.FromArgb(newColor)

       For Each newComponent In newComponents
           Dim oItem As Object = newComponent
           If TypeOf oItem Is DorroTo.RenderControl.Primes.DrawRegion.RegionItem Then
               oItem = CType(oItem, DorroTo.RenderControl.Primes.DrawRegion.RegionItem).Item
           End If
           Select Case oItem.GetType()
               Case GetType(DorroTo.RenderControl.Primes.DrawRegion.RegionLine)
                   Dim RegionLine As DorroTo.RenderControl.Primes.DrawRegion.RegionLine = CType(oItem, DorroTo.RenderControl.Primes.DrawRegion.RegionLine)

                   Dim NewLC As New LineComponent(New PointD(RegionLine.X1, RegionLine.Y1), New PointD(RegionLine.X2, RegionLine.Y2), Me.FillColor.ToArgb, False)
                   Me.Components.Add(NewLC)

               Case GetType(DorroTo.RenderControl.Primes.DrawRegion.RegionArc)
                   Dim RegionArc As DorroTo.RenderControl.Primes.DrawRegion.RegionArc = CType(oItem, DorroTo.RenderControl.Primes.DrawRegion.RegionArc)

                   Dim NewRC As New RadiusComponent(RegionArc.Radius, New PointD(RegionArc.CenterX, RegionArc.CenterY), RegionArc.StartAngle, RegionArc.EndAngle, Me.FillColor.ToArgb)
                   Me.Components.Add(NewRC)

               Case Else
                   Dim NewComp As IComponent = TryCast(newComponent, IComponent)
                   If Not NewComp Is Nothing Then
                       Me.Components.Add(NewComp)
                   End If
           End Select
       Next newComponent
   End Sub

   ''' <summary>
   ''' Copies fill colour and the keep-colour flag from the primitive and adds one child per line or
   ''' arc item, in item order; items of any other region type are ignored.
   ''' </summary>
   Public Sub New(ByVal SourceDrawRegion As DorroTo.RenderControl.Primes.DrawRegion)
     ' Put any initialization logic in here
     Me.New()

     ' Set before the loop because each child's Color is taken from FillColor.
     Me.FillColor = SourceDrawRegion.Fill

     For Each DrawRegionItem As DorroTo.RenderControl.Primes.DrawRegion.RegionItem In SourceDrawRegion.RegionItems
       Select Case DrawRegionItem.Type
         Case DorroTo.RenderControl.Primes.DrawRegion.RegionType.Line
           Dim DrawRegionItemLine As DorroTo.RenderControl.Primes.DrawRegion.RegionLine = CType(DrawRegionItem.Item, DorroTo.RenderControl.Primes.DrawRegion.RegionLine)

           ' The line is built from the primitive and its colour is then replaced by the region's
           ' fill colour.
           Dim TempLineComponent As New LineComponent(DrawRegionItemLine)
           TempLineComponent.Color = Me.FillColor
           Me.Components.Add(TempLineComponent)


         Case DorroTo.RenderControl.Primes.DrawRegion.RegionType.Arc
           Dim DrawRegionItemArc As DorroTo.RenderControl.Primes.DrawRegion.RegionArc = CType(DrawRegionItem.Item, DorroTo.RenderControl.Primes.DrawRegion.RegionArc)
           Dim TempRadiusComponent As New RadiusComponent(DrawRegionItemArc)

           TempRadiusComponent.Color = Me.FillColor
           Me.Components.Add(TempRadiusComponent)
       End Select
     Next DrawRegionItem

     Me.KeepColorWhenSelected = SourceDrawRegion.KeepColorWhenSelected
   End Sub

   ''' <summary>
   ''' Outlines the rectangle as a closed loop of four lines: (X1,Y1) to (X1,Y2) to (X2,Y2) to
   ''' (X2,Y1) and back to (X1,Y1). For X1=0, Y1=0, X2=10, Y2=5 the edges are (0,0)-(0,5),
   ''' (0,5)-(10,5), (10,5)-(10,0) and (10,0)-(0,0).
   ''' </summary>
   Public Sub New(ByVal SourceDrawRectangle As DorroTo.RenderControl.Primes.DrawRectangle)
     ' Put any initialization logic in here
     Me.New()

     ' With Nothing the region stays empty, with the default white fill.
     If Not SourceDrawRectangle Is Nothing Then
       Me.FillColor = SourceDrawRectangle.Fill

       ' The line created here is replaced at once by the first edge.
       Dim NewLineComponent As LineComponent = New LineComponent()

       NewLineComponent = New LineComponent(New PointD(SourceDrawRectangle.X1, SourceDrawRectangle.Y1), New PointD(SourceDrawRectangle.X1, SourceDrawRectangle.Y2), Me.FillColor.ToArgb, False)
       Me.Components.Add(NewLineComponent)

       NewLineComponent = New LineComponent(New PointD(SourceDrawRectangle.X1, SourceDrawRectangle.Y2), New PointD(SourceDrawRectangle.X2, SourceDrawRectangle.Y2), Me.FillColor.ToArgb, False)
       Me.Components.Add(NewLineComponent)

       NewLineComponent = New LineComponent(New PointD(SourceDrawRectangle.X2, SourceDrawRectangle.Y2), New PointD(SourceDrawRectangle.X2, SourceDrawRectangle.Y1), Me.FillColor.ToArgb, False)
       Me.Components.Add(NewLineComponent)

       NewLineComponent = New LineComponent(New PointD(SourceDrawRectangle.X2, SourceDrawRectangle.Y1), New PointD(SourceDrawRectangle.X1, SourceDrawRectangle.Y1), Me.FillColor.ToArgb, False)
       Me.Components.Add(NewLineComponent)
     End If
   End Sub

   ''' <summary>
   ''' Deep copy through Copy, so the two regions share no child components.
   ''' </summary>
   Public Sub New(ByVal SourceItem As RegionComponent)
     Me.New()
     Me.Copy(SourceItem)
   End Sub
#End Region

#Region " Public Events "

#End Region

#Region " Public Properties "
   Public Property KeepColorWhenSelected() As Boolean
     Get
       Return Me.bKeepColorWhenSelected
     End Get
     Set(ByVal value As Boolean)
       Me.bKeepColorWhenSelected = value
     End Set
   End Property


#End Region

#Region " Public Functions & Sub Routines "

#End Region

#Region " IComponent Members "

   Public Property ComponentLocation() As ComponentLocations Implements PKLibrary.IComponent.ComponentLocation
       Get
           Return oComponentLocation

       End Get
       Set(ByVal value As ComponentLocations)
           oComponentLocation = value
       End Set
   End Property

   ''' <summary>
   ''' Always Region; Copy and ComponentsMatch rely on this value to recognise region components.
   ''' </summary>
   Public ReadOnly Property ComponentType() As ComponentTypes Implements PKLibrary.IComponent.ComponentType
       Get
           Return PKLibrary.ComponentTypes.Region
       End Get
   End Property

   ''' <summary>
   ''' Each child mirrors about the same reference point, so the region flips as one shape.
   ''' </summary>
   Public Sub FlipHorizontally(ByVal ReferencePoint As PointD) Implements PKLibrary.IComponent.FlipHorizontally
       For Each oComponent As IComponent In Me.oComponents
           oComponent.FlipHorizontally(ReferencePoint)
       Next
   End Sub

   Public Sub FlipVertically(ByVal ReferencePoint As PointD) Implements PKLibrary.IComponent.FlipVertically
       For Each oComponent As IComponent In Me.oComponents
           oComponent.FlipVertically(ReferencePoint)
       Next
   End Sub

   ''' <summary>
   ''' Returns a one-element array holding the DrawRegion made by GeneratePrime.
   ''' </summary>
   Public Function GenerateGeneralPrimeList() As DorroTo.RenderControl.Primes.ADrawItems() Implements PKLibrary.IComponent.GenerateGeneralPrimeList
       Dim oPrimes() As DorroTo.RenderControl.Primes.ADrawItems = New DorroTo.RenderControl.Primes.ADrawItems(0) {}
       oPrimes(0) = Me.GeneratePrime()

       Return oPrimes
   End Function

   ''' <summary>
   ''' Adds one line or arc to a new DrawRegion per child, in list order, narrowing the double
   ''' coordinates to Single. Children that are neither Line nor Radius are left out. The outline
   ''' colour equals the fill colour, and FillPrime is set to None.
   ''' </summary>
   Public Function GeneratePrime() As DorroTo.RenderControl.Primes.DrawRegion
       Dim oDrawRegion As New DorroTo.RenderControl.Primes.DrawRegion()

       For Each oComponent As IComponent In Me.Components
           Select Case oComponent.ComponentType
               Case PKLibrary.ComponentTypes.Line
                   Dim oLineComponent As PKLibrary.LineComponent = CType(oComponent, PKLibrary.LineComponent)
                   oDrawRegion.AddLine(Convert.ToSingle(oLineComponent.StartX), Convert.ToSingle(oLineComponent.StartY), Convert.ToSingle(oLineComponent.EndX), Convert.ToSingle(oLineComponent.EndY))

               Case PKLibrary.ComponentTypes.Radius
                   Dim oRadiusComponent As PKLibrary.RadiusComponent = CType(oComponent, PKLibrary.RadiusComponent)
                   ' The arc is rebuilt from centre, radius and start and end angles, with each
                   ' value passed on exactly as the RadiusComponent holds it.
                   oDrawRegion.AddArc(CType(oRadiusComponent.CenterPoint.X, Single), CType(oRadiusComponent.CenterPoint.Y, Single), CType(oRadiusComponent.Radius, Single), CType(oRadiusComponent.StartAngle, Single), CType(oRadiusComponent.EndAngle, Single))
           End Select
       Next oComponent

       oDrawRegion.Fill = Me.FillColor

       oDrawRegion.FillPrime = DorroTo.RenderControl.Primes.PrimeFill.None
       oDrawRegion.LineColor = Me.FillColor
       oDrawRegion.KeepColorWhenSelected = Me.KeepColorWhenSelected

       Return oDrawRegion
   End Function

   ''' <summary>
   ''' Returns Nothing; no segment is produced for a region.
   ''' </summary>
   Public Function GenerateSegment() As WeltaRia.ISegment Implements PKLibrary.IComponent.GenerateSegment
     Return Nothing
   End Function

   ''' <summary>
   ''' Joins each child's point list in child order; points are not de-duplicated here.
   ''' </summary>
   Public Function GetAllPoints() As List(Of PointD) Implements PKLibrary.IComponent.GetAllPoints
       Dim oPoints As New List(Of PointD)

       For Each oComponent As IComponent In Me.Components
           oPoints.AddRange(oComponent.GetAllPoints())
       Next oComponent

       Return oPoints
   End Function

   ''' <summary>
   ''' A region reports no facing direction.
   ''' </summary>
   Public Function GetFacing() As WeltaRia.FacingTypes Implements PKLibrary.IComponent.GetFacing
       Return WeltaRia.FacingTypes.Undefined
   End Function

   ''' <summary>
   ''' Returns Nothing for a single component to compare.
   ''' </summary>
   Public Function GetIntersectionPoints(ByVal CompairComponent As PKLibrary.IComponent) As System.Collections.Generic.List(Of PKLibrary.PointD) Implements PKLibrary.IComponent.GetIntersectionPoints
     Return Nothing
   End Function

   ''' <summary>
   ''' Returns Nothing for an array of components as well.
   ''' </summary>
   Public Function GetIntersectionPoints(ByVal CompairComponents() As PKLibrary.IComponent) As System.Collections.Generic.List(Of PKLibrary.PointD) Implements PKLibrary.IComponent.GetIntersectionPoints
     Return Nothing
   End Function

   ''' <summary>
   ''' Returns Nothing; no normal line is produced for a region.
   ''' </summary>
   Public Function GetPerpendicularNormalComponent(ByVal Magnitude As Double, ByVal Offset As Double) As PKLibrary.LineComponent Implements PKLibrary.IComponent.GetPerpendicularNormalComponent
     Return Nothing
   End Function

   ''' <summary>
   ''' Delegates to the overload below with FlipMatrix False.
   ''' </summary>
   Public Function GetTransformedComponent(ByVal ConversionMatrix As System.Drawing.Drawing2D.Matrix) As PKLibrary.IComponent Implements PKLibrary.IComponent.GetTransformedComponent
     Return Me.GetTransformedComponent(ConversionMatrix, False)
   End Function

   ''' <summary>
   ''' Copies this region to keep its ID, location, colour and flag, then swaps the copied children
   ''' for a fresh list of each child's transformed component. The original region and its children
   ''' are left as they were.
   ''' </summary>
   Public Function GetTransformedComponent(ByVal ConversionMatrix As System.Drawing.Drawing2D.Matrix, ByVal FlipMatrix As Boolean) As PKLibrary.IComponent Implements PKLibrary.IComponent.GetTransformedComponent
     Dim oRegionComp As New RegionComponent(Me)
     oRegionComp.Components = New List(Of IComponent)()

     For Each oComponent As IComponent In Me.Components
       oRegionComp.Components.Add(oComponent.GetTransformedComponent(ConversionMatrix, FlipMatrix))
     Next oComponent

     Return oRegionComp
   End Function

   ''' <summary>
   ''' Stored only; nothing in this class reads it.
   ''' </summary>
   Public Property ID() As String Implements PKLibrary.IComponent.ID
       Get
           Return strID
       End Get
       Set(ByVal value As String)
           strID = value
       End Set
   End Property

   Public Property FillColor() As Color
     Get
       Return Me.oFillColor
     End Get
     Set(ByVal value As Color)
       Me.oFillColor = value
     End Set
   End Property

   ''' <summary>
   ''' The setter replaces the whole list, and the transformed copy relies on this to drop the
   ''' children that Copy made.
   ''' </summary>
   Public Property Components() As List(Of IComponent)
     Get
       Return Me.oComponents
     End Get
     Set(ByVal value As List(Of IComponent))
       Me.oComponents = value
     End Set
   End Property

   ''' <summary>
   ''' Returns False for any point.
   ''' </summary>
   Public Function IsPointOnLine(ByVal SourcePoint As PKLibrary.PointD) As Boolean Implements PKLibrary.IComponent.IsPointOnLine
     Return False
   End Function

   ''' <summary>
   ''' Returns Nothing, which reads as 0.0 for a Double.
   ''' </summary>
   Public ReadOnly Property Length() As Double Implements PKLibrary.IComponent.Length
     Get
       Return Nothing
     End Get
   End Property

   Public ReadOnly Property MidPoint() As WeltaRia.PKLibrary.PointD Implements WeltaRia.PKLibrary.IComponent.MidPoint
     Get

     End Get
   End Property

   ''' <summary>
   ''' Each child rotates about the same pivot by the same angle in radians.
   ''' </summary>
   Public Sub Rotate(ByVal PivotPoint As PKLibrary.PointD, ByVal Radians As Double) Implements PKLibrary.IComponent.Rotate
     For Each oComp As IComponent In Me.Components
       oComp.Rotate(PivotPoint, Radians)
     Next
   End Sub

   Public Property StartPoint() As PKLibrary.PointD Implements PKLibrary.IComponent.StartPoint
     Get
     End Get
     Set(ByVal value As PKLibrary.PointD)

     End Set
   End Property

   Public Property EndPoint() As PKLibrary.PointD Implements PKLibrary.IComponent.EndPoint
     Get
     End Get
     Set(ByVal value As PKLibrary.PointD)

     End Set
   End Property

   ''' <summary>
   ''' Each child is moved by the same reference-to-destination offset, keeping the children's
   ''' relative positions.
   ''' </summary>
   Public Sub Translate(ByVal Referencepoint As PKLibrary.PointD, ByVal DestinationPoint As PKLibrary.PointD) Implements PKLibrary.IComponent.Translate
     For Each oComp As IComponent In Me.Components
       oComp.Translate(Referencepoint, DestinationPoint)
     Next
   End Sub
#End Region

#Region " ACopyableComparable Overrides "
   ''' <summary>
   ''' True only when the other component reports type Region and is this very instance; a separate
   ''' region with identical content does not match.
   ''' </summary>
   Public Function ComponentsMatch(ByVal oCompareComponent As PKLibrary.IComponent) As Boolean Implements PKLibrary.IComponent.ComponentsMatch
     Dim bMatch As Boolean = False

     If Not Me Is Nothing AndAlso Not oCompareComponent Is Nothing AndAlso oCompareComponent.ComponentType = ComponentTypes.Region AndAlso ReferenceEquals(Me, oCompareComponent) Then
       bMatch = True
     End If

     Return bMatch
   End Function
#End Region

#Region " ADP Overrides "
   ''' <summary>
   ''' Parses the XML text and passes its root element to the node overload, returning that
   ''' overload's messages.
   ''' </summary>
   Public Overrides Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String
     Dim oReturnMessages As String = String.Empty
     ' Create an XML document out of the serialization.
     Dim oXMLDoc As New XmlDocument
     ' Malformed XML makes LoadXml throw before anything is loaded.
     oXMLDoc.LoadXml(ADPSerialization)

     ' Get the xml node.
     Dim oADPNode As XmlNode = oXMLDoc.DocumentElement

     oReturnMessages = Me.LoadSerialization(oADPNode, CheckPKUpdate)

     Return oReturnMessages
   End Function

   ''' <summary>
   ''' Reads only a root element named RegionComponent. Children are appended to the existing list,
   ''' which is not cleared first, so loading into a filled region adds to it. Child elements with
   ''' other names are skipped. Messages from the child loads are not collected, so the result is
   ''' the empty string.
   ''' </summary>
   Public Overrides Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String
     Dim oReturnMessages As String = ""

     If ADPNode.Name = "RegionComponent" Then
       For Each oChildNode As XmlNode In ADPNode.ChildNodes
         Dim sValue As String = ""
         ' A missing Value attribute leaves sValue empty, and only the Color case uses it.
         If Not IsNothing(oChildNode.Attributes("Value")) Then
           sValue = oChildNode.Attributes("Value").Value
         End If

         Select Case oChildNode.Name
           Case "Color"
             ' The value is the signed ARGB integer written by GetSerialization; for example, -1
             ' reads back as opaque white.
             Me.FillColor = Color.FromArgb(CType(sValue, Integer))
           Case "LineComponent"
             Dim oLineComponent As New LineComponent
             oLineComponent.LoadSerialization(oChildNode, CheckPKUpdate)
             Me.Components.Add(oLineComponent)
           Case "RadiusComponent"
             Dim oRadiusComponent As New RadiusComponent
             oRadiusComponent.LoadSerialization(oChildNode, CheckPKUpdate)
             Me.Components.Add(oRadiusComponent)
         End Select
       Next oChildNode
     End If

     Return oReturnMessages
   End Function

   ''' <summary>
   ''' Writes a RegionComponent element holding a Color element with the fill as a signed ARGB
   ''' integer, followed by each child's own serialization in list order. The keep-colour flag is
   ''' not written.
   ''' </summary>
   Public Overrides Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
     Dim oStringBuilder As New System.Text.StringBuilder()
     Dim oWriter As XmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings())

     ' Start of Data Records
     oWriter.WriteStartElement("RegionComponent")

     oWriter.WriteStartElement("Color", Nothing)
     oWriter.WriteAttributeString("Value", Me.FillColor.ToArgb().ToString())
     oWriter.WriteEndElement()

     For Each oComponent As IComponent In Me.Components
       ' WriteRaw inserts each child's XML unchanged, so the reader sees child elements named by
       ' the children themselves, such as LineComponent or RadiusComponent.
       oWriter.WriteRaw(oComponent.GetSerialization(ForStandard, ForHashCode))
     Next oComponent

     oWriter.WriteEndElement()

     ' Flush and Close must run before reading the builder, or buffered output would be missing
     ' from the returned string.
     oWriter.Flush()
     oWriter.Close()

     Return oStringBuilder.ToString()
   End Function
#End Region

#Region " ICopyableComparable Members "

   ''' <summary>
   ''' Always takes ID and ComponentLocation from the source. Colour, flag and children are copied
   ''' only when the source is a region. Existing children are cleared, and each Line or Radius
   ''' child is rebuilt through its copy constructor, while children of other types are dropped.
   ''' Returns True only for a region source.
   ''' </summary>
   Public Function Copy(ByVal SourceComponent As PKLibrary.IComponent) As Boolean Implements PKLibrary.IComponent.Copy

     Dim bCopied As Boolean = False
     Me.ID = SourceComponent.ID
     Me.ComponentLocation = SourceComponent.ComponentLocation

     If SourceComponent.ComponentType = ComponentTypes.Region Then
       Dim oRegionComponent As RegionComponent = CType(SourceComponent, RegionComponent)

       Me.FillColor = oRegionComponent.FillColor
       Me.KeepColorWhenSelected = oRegionComponent.KeepColorWhenSelected

       Me.Components.Clear()

       For Each oComponent As IComponent In oRegionComponent.Components
         Select Case oComponent.ComponentType
           Case PKLibrary.ComponentTypes.Line
             Me.Components.Add(New LineComponent(CType(oComponent, LineComponent)))
           Case PKLibrary.ComponentTypes.Radius
             Me.Components.Add(New RadiusComponent(CType(oComponent, RadiusComponent)))
         End Select
       Next oComponent

       bCopied = True
     End If

     Return bCopied
   End Function

   ''' <summary>
   ''' Returns a deep copy made through the copy constructor.
   ''' </summary>
   Public Function CloneComponent() As IComponent Implements PKLibrary.IComponent.CloneComponent
     Return New RegionComponent(Me)
   End Function

#End Region

#Region " IComponent Members Not Used "
   ''' <summary>
   ''' Always returns False; a region has no single start point to move.
   ''' </summary>
   Public Function UpdateStartPoint(ByVal NewPoint As PKLibrary.PointD) As Boolean Implements PKLibrary.IComponent.UpdateStartPoint
     Return False
   End Function

   ''' <summary>
   ''' Always returns False, leaving the children unchanged.
   ''' </summary>
   Public Function UpdateEndPoint(ByVal NewPont As PKLibrary.PointD) As Boolean Implements PKLibrary.IComponent.UpdateEndPoint
     Return False
   End Function

   ''' <summary>
   ''' Returns Nothing; no DXF path text is built for a region.
   ''' </summary>
   Public Function GetDXFPathString(ByVal LayerName As String) As String Implements PKLibrary.IComponent.GetDXFPathString
     Return Nothing
   End Function

   ''' <summary>
   ''' Returns Nothing; no XAML path text is built for a region.
   ''' </summary>
   Public Function GetXAMLPathString() As String Implements PKLibrary.IComponent.GetXAMLPathString
     Return Nothing
   End Function
#End Region

 End Class
