' Models a door as a row of slabs separated by vertical interlocks, all inside an inset of the
' door's own outline. SlabCount drives RegenerateInsideItems, which adds or drops slabs and
' interlocks so that there is one interlock fewer than there are slabs, and resizes the interlock
' width array to match. Recalculate first builds the inset container, then spaces and clips the
' interlocks, and then fills each slab between its neighbouring boundaries. Drawing, XML
' serialization and child enumeration all walk the same three parts: container, slabs and
' interlocks.
Imports System.Xml
Imports WeltaRia.DrawingToolBasics
Imports WeltaRia.PKCommon.SharedLibrary

Public Class StileAndRailDoor
   Inherits AAdvacnedDrawingParametric

#Region "Variables"
   ''' <summary>
   ''' Inset outline built from FrameToSlabOffsets on each Recalculate; it clips the interlocks and
   ''' bounds the slabs.
   ''' </summary>
   Private oInsideContainer As AAdvacnedDrawingParametric
   Private iSlabCount As Integer = 1
   Private oSlabs As New List(Of StileAndRailSlab)
   Private oInterlocks As New List(Of AAdvacnedDrawingParametric)
   ''' <summary>
   ''' Back-reference used to pass recalculation upward; Dispose clears it.
   ''' </summary>
   Private oParentDoorSystem As StileAndRailDoorSystem = Nothing
#End Region

#Region "Constructor - Destructor - "
   Public Sub New()
      DrawingSettings.LayerName = "Door"
      DrawingSettings.LayerDrawOrder = 100
      DrawingSettings.SelectionOrder = 100

      ' there may already be some children
      CalculationSpecifications = New StileAndRailDoorCalculationSpecifications(Me)

      RegenerateInsideItems()
   End Sub

   Public Overrides Sub Dispose()
      MyBase.Dispose()
      ' Drops the back-reference after the base cleanup so a disposed door no longer points at its
      ' system.
      ParentDoorSystem = Nothing
   End Sub
#End Region

#Region "Properties"

   Public Property SlabCount() As Integer
      Get
         Return iSlabCount
      End Get
      Set(ByVal value As Integer)
         iSlabCount = value
         ' Children are rebuilt before the change is announced, so listeners see slab and
         ' interlock lists that already match the new count.
         RegenerateInsideItems()
         OnPropertyChanged("SlabCount")
      End Set
   End Property

   Public Property Slabs() As List(Of StileAndRailSlab)
      Get
         Return oSlabs
      End Get
      Set(ByVal value As List(Of StileAndRailSlab))
         ' Replacing the list does not call RegenerateInsideItems, so the new list's size may
         ' differ from SlabCount until the count is set again.
         oSlabs = value
         OnPropertyChanged("Slabs")
      End Set
   End Property

   Public Property Interlocks() As List(Of AAdvacnedDrawingParametric)
      Get
         Return oInterlocks
      End Get
      Set(ByVal value As List(Of AAdvacnedDrawingParametric))
         oInterlocks = value
         OnPropertyChanged("Interlocks")
      End Set
   End Property

   Public Property ParentDoorSystem() As StileAndRailDoorSystem
      Get
         Return oParentDoorSystem
      End Get
      Set(ByVal value As StileAndRailDoorSystem)
         oParentDoorSystem = value
         OnPropertyChanged("ParentDoorSystem")
      End Set
   End Property

   Private Property InsideContainer() As AAdvacnedDrawingParametric
      Get
         Return oInsideContainer
      End Get
      Set(ByVal value As AAdvacnedDrawingParametric)
         oInsideContainer = value
         OnPropertyChanged("InsideContainer")
      End Set
   End Property

   Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
      Get
         Return AdvancedDrawingParametricTypes.SnRDoor
      End Get
   End Property

   Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
      Get
         Return Nothing
      End Get
   End Property

#End Region

#Region "Methods - Public"
   ''' <summary>
   ''' Adds or removes items so the slabs match SlabCount. For example, going from 1 to 3 slabs
   ''' adds two slabs and two interlocks.
   ''' </summary>
   Private Sub RegenerateInsideItems()
      If Slabs.Count <> SlabCount Then
         Dim i As Integer
         ' Runs only when growing. Starting at the current count keeps existing slabs and appends
         ' the missing ones.
         For i = Slabs.Count To SlabCount - 1
            Dim oSlab As StileAndRailSlab = New StileAndRailSlab()
            ' Non-rectangular doors let each slab take its outline from the shape; Recalculate
            ' sets this flag again on every pass.
            If Shape <> ExtendedShapes.Rectangle Then
               oSlab.AutoGenerateFromShape = True
            End If
            oSlab.ParentDoor = Me
            Slabs.Add(oSlab)
            OnSubParametricAdded(Me, oSlab)

            ' The first slab has no interlock to its left, so interlocks stay one fewer than
            ' slabs. Going from 1 to 3 slabs, i is 1 and then 2, which adds two interlocks.
            If i > 0 Then
               Dim oInterlock As GeneralShapeParametric = New GeneralShapeParametric
               Interlocks.Add(oInterlock)
               OnSubParametricAdded(Me, oInterlock)
            End If
         Next
         ' Each removed slab and interlock is announced, as each added one is.
         Do While Slabs.Count > SlabCount
            Dim oSlab As StileAndRailSlab = Slabs(Slabs.Count - 1)
            Slabs.RemoveAt(Slabs.Count - 1)
            OnSubParametricRemoved(oSlab)
         Loop
         ' The Max keeps the target at zero when SlabCount is 0 or negative, so every interlock is
         ' removed.
         Do While Interlocks.Count > Math.Max(SlabCount - 1, 0)
            Dim oInterlock As AAdvacnedDrawingParametric = Interlocks(Interlocks.Count - 1)
            Interlocks.RemoveAt(Interlocks.Count - 1)
            OnSubParametricRemoved(oInterlock)
         Loop
         ' An upper bound of Interlocks.Count - 1 gives one width per interlock. When there are no
         ' interlocks, it gives a zero-length array, and Preserve keeps the existing widths.
         ReDim Preserve CalculationSpecifications.InterlockWidths(Interlocks.Count - 1)

      End If
   End Sub

   ''' <summary>
   ''' Returns the same value as ParentDoorSystem, including Nothing when no system is set.
   ''' </summary>
   Public Function GetParentDoorSystem() As StileAndRailDoorSystem
      If Not IsNothing(ParentDoorSystem) Then
         Return ParentDoorSystem
      Else
         Return Nothing
      End If
   End Function

#Region "Recalculate"
   Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                           ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                           ByVal RecalculationDirection As RecalculationDirections)
      MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

      ' generate the inside shape
      InsideContainer = GenerateOffsetShape(CalculationSpecifications.FrameToSlabOffsets)


      ' --------------------------------------------------------------------
      ' Place the interlocks
      ' --------------------------------------------------------------------

      For Cnt = 0 To Interlocks.Count - 1
         ' set the width
         If CalculationSpecifications.InterlockWidths.Length = Interlocks.Count Then
            ' The stored widths are used only when their count matches the interlocks; otherwise
            ' every interlock falls back to 0.5.
            Interlocks(Cnt).Width = CalculationSpecifications.InterlockWidths(Cnt)
         Else
            Interlocks(Cnt).Width = 0.5
         End If

         Interlocks(Cnt).Shape = ExtendedShapes.Rectangle
         ' Each interlock is made 100 taller than the door at both top and bottom, so the later
         ' intersection with the container, not this rectangle, sets its real height.
         Interlocks(Cnt).StartY = StartY - (100)
         Interlocks(Cnt).Height = Height + (200)
         Dim dWidth As Double
         dWidth = Width
         Dim dSpacing As Double

         Dim iOneBasedStart As Integer = -1
         Dim iOneBasedTotal As Integer = Interlocks.Count

         ' The half-width of the first interlock widens the span on both sides, for every
         ' interlock.
         Dim dInterlocksSectionWidth As Double = Interlocks(0).Width / 2
         Dim dStartX, dEndX As Double
         dStartX = StartX
         dEndX = StartX + Width

         Dim iDivision As Integer
         ' Because iOneBasedStart is -1, the divisor equals the interlock count, and the span is
         ' cut into count + 1 equal steps.
         iDivision = iOneBasedTotal - (iOneBasedStart + 1)

         dSpacing = (((dEndX + dInterlocksSectionWidth) - (dStartX - dInterlocksSectionWidth)) / (iDivision + 1))

         ' Each interlock is centred on the (Cnt + 1)th division point. For example, with StartX
         ' 0, Width 30 and two interlocks of width 1, the spacing is 31 / 3 ≈ 10.333. The centres
         ' fall at about 9.833 and 20.167, and StartX for the first is about 9.333.
         Interlocks(Cnt).StartX = (dStartX - dInterlocksSectionWidth) + (dSpacing * (Cnt - iOneBasedStart)) - (Interlocks(Cnt).Width / 2)
         Interlocks(Cnt).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

         ' the cut stock object - underlayment
         Dim oCut As AAdvacnedDrawingParametric = Interlocks(Cnt).GetIntersectionObject(InsideContainer)
         If Not IsNothing(oCut) Then
            Interlocks(Cnt).SimpleCopyFromExisting(oCut)
            Interlocks(Cnt).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
         End If
      Next

      ' --------------------------------------------------------------------
      ' Generate all of the slabs
      ' --------------------------------------------------------------------
      For Cnt = 0 To Slabs.Count - 1
         If Shape <> ExtendedShapes.Rectangle Then
            Slabs(Cnt).AutoGenerateFromShape = True
         Else
            Slabs(Cnt).AutoGenerateFromShape = False
         End If

         Dim aFrames As New List(Of IComponent)
         Dim oPoint As PointD

         ' Reversed container components form the outer boundary of the fill region for every
         ' slab.
         aFrames.AddRange(InsideContainer.GetReversedComponents)

         ' A slab after the first is bounded on the left by the interlock before it, and its fill
         ' seed starts from that interlock's bottom-right corner. The first slab seeds from the
         ' container's bottom-left corner.
         If Cnt > 0 Then
            aFrames.AddRange(Interlocks(Cnt - 1).Components)

            oPoint = GetRightBottomPoint(Interlocks(Cnt - 1).GetAllVerticies)
         Else
            oPoint = GetBottomLeftPoint(InsideContainer.GetAllVerticies)
         End If

         ' protect against at complementary angles
         ' when the interlocks have already been compressed to the edges
         oPoint.X += 0.001
         ' The nudge moves the seed point slightly right of and above the corner, so it lies
         ' inside the region to be filled rather than on its edge.
         oPoint.Y += 1

         ' Every slab except the last is also closed on the right by the interlock at its own
         ' index. The interlocks must therefore be placed before any slab is filled.
         If Cnt < Slabs.Count - 1 Then
            aFrames.AddRange(Interlocks(Cnt).Components)
         End If

         ' When a filled object comes back, its geometry is copied into the slab and the slab is
         ' recalculated; otherwise the slab keeps its previous shape.
         Dim oCut As AAdvacnedDrawingParametric = Slabs(Cnt).GetFilledObject(aFrames.ToArray, New PointD(oPoint.X, oPoint.Y))
         If Not IsNothing(oCut) Then
            Slabs(Cnt).SimpleCopyFromExisting(oCut)
            Slabs(Cnt).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
         End If
      Next
      ' --------------------------------------------------------------------

      If RecalculationDirection <> RecalculationDirections.FromParent _
            AndAlso Not IsNothing(ParentDoorSystem) Then
         ParentDoorSystem.Recalculate(RecalculationSource, Me, RecalculationDirections.FromChild)
      End If
   End Sub
#End Region

   Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
      Dim oALDrawLayers As System.Collections.ArrayList = New System.Collections.ArrayList()
      oALDrawLayers.AddRange(MyBase.DrawMeLayers(oALLayers))

      ' The inner frame outline is built from FrameToInsideFrameOffsets on each draw and is not
      ' stored. It is drawn after the base layers and before the children.
      oALDrawLayers.AddRange(GenerateOffsetShape(CalculationSpecifications.FrameToInsideFrameOffsets).DrawMeLayers(oALLayers))

      ' Slabs are drawn before interlocks, and any child that is not valid for drawing is skipped.
      If DrawChildrenParametrics Then
         For Each oSlab As StileAndRailSlab In Slabs
            If oSlab.ValidForDrawing Then
               oALDrawLayers.AddRange(oSlab.DrawMeLayers(oALLayers))
            End If
         Next
         For Each oInterlock As AAdvacnedDrawingParametric In Interlocks
            If oInterlock.ValidForDrawing Then
               oALDrawLayers.AddRange(oInterlock.DrawMeLayers(oALLayers))
            End If
         Next

      End If

      Return oALDrawLayers

   End Function

#End Region

#Region "Specifications"
   ''' <summary>
   ''' Shadows the base property with the door's own specification type, so InterlockWidths and the
   ''' offset settings can be reached. The value itself is stored in the base class.
   ''' </summary>
   Public Shadows Property CalculationSpecifications() As StileAndRailDoorCalculationSpecifications
      Get
         Return MyBase.CalculationSpecifications
      End Get
      Set(ByVal value As StileAndRailDoorCalculationSpecifications)
         MyBase.CalculationSpecifications = value
      End Set
   End Property
#End Region

#Region "Serialization"
   Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
      MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

      ' The container element is written only when a container exists; on loading, it is created
      ' on demand.
      If Not IsNothing(oInsideContainer) Then
         Writer.WriteStartElement("InsideContainer")
         ' Each child writes its own XML as raw text inside the wrapper element.
         Writer.WriteRaw(oInsideContainer.GetSerialization(ForStandard, ForHashCode))
         Writer.WriteEndElement()
      End If

      Writer.WriteStartElement("SlabCount")
      Writer.WriteAttributeString("Value", iSlabCount.ToString)
      Writer.WriteEndElement()

      Writer.WriteStartElement("Slabs")
      For Each oSlab As StileAndRailSlab In oSlabs
         Writer.WriteRaw(oSlab.GetSerialization(ForStandard, ForHashCode))
      Next
      Writer.WriteEndElement()

      Writer.WriteStartElement("Interlocks")
      For Each oInterlock As AAdvacnedDrawingParametric In oInterlocks
         Writer.WriteRaw(oInterlock.GetSerialization(ForStandard, ForHashCode))
      Next
      Writer.WriteEndElement()

   End Sub

   Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
      Dim Results As String = ""
      Select Case SourceNode.Name
         Case "InsideContainer"
            If IsNothing(oInsideContainer) Then
               oInsideContainer = New GeneralShapeParametric
            End If
            oInsideContainer.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
         Case "SlabCount"
            If FoundStandardValue.Length > 0 Then
               ' Assigns the field directly, so loading does not regenerate slabs or raise a
               ' change notice. An empty value leaves the count unchanged, and Integer.Parse
               ' throws on text that is not a number.
               iSlabCount = Integer.Parse(FoundStandardValue)
            End If

         Case "Slabs"
            ' Existing slabs are replaced completely; each new slab gets this door as its parent
            ' before it loads.
            oSlabs.Clear()

            For Each oNode As XmlNode In SourceNode.ChildNodes
               Dim oSlab As New StileAndRailSlab
               oSlab.ParentDoor = Me
               Results &= oSlab.LoadSerialization(oNode, CheckPKUpdate)
               oSlabs.Add(oSlab)
            Next
         Case "Interlocks"
            oInterlocks.Clear()

            For Each oNode As XmlNode In SourceNode.ChildNodes
               ' Every interlock is rebuilt as a GeneralShapeParametric, the same type
               ' RegenerateInsideItems creates.
               Dim oInterlock As New GeneralShapeParametric
               Results &= oInterlock.LoadSerialization(oNode, CheckPKUpdate)
               oInterlocks.Add(oInterlock)
            Next
         Case Else
            ' Unrecognised elements go to the base class, and all load messages are joined into
            ' one result string.
            Results &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
      End Select
      Return Results
   End Function
#End Region

#Region "Child management"
   Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
      ' Base children come first, then the container, then the slabs and then the interlocks. When
      ' searching recursively, each item's descendants follow directly after that item.
      Dim oADPList As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

      If Not IsNothing(oInsideContainer) Then
         oADPList.Add(oInsideContainer)
         If SearchRecursively Then
            oADPList.AddRange(oInsideContainer.GetChildADPs(SearchRecursively))
         End If

      End If

      For Each oSlab As StileAndRailSlab In oSlabs
         oADPList.Add(oSlab)
         If SearchRecursively Then
            oADPList.AddRange(oSlab.GetChildADPs(SearchRecursively))
         End If
      Next
      For Each oInterlock As AAdvacnedDrawingParametric In oInterlocks
         oADPList.Add(oInterlock)
         If SearchRecursively Then
            oADPList.AddRange(oInterlock.GetChildADPs(SearchRecursively))
         End If
      Next

      Return oADPList.ToArray
   End Function
#End Region


End Class
