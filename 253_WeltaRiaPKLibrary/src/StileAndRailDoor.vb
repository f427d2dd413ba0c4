' Models a door as side-by-side slabs separated by vertical interlock strips, all laid out inside
' an offset of the door's own outline. Changing SlabCount rebuilds the slab and interlock lists
' and resizes the interlock width array in the calculation specifications. Recalculate then places
' the interlocks left to right, clips them to the inside container, and fills each slab region
' bounded by the container edges and its neighbouring interlocks. A recalculation that does not
' come from the parent is passed up to the parent door system. Serialization and GetChildADPs walk
' the same children: the inside container, then the slabs, then the interlocks.
Imports System.Xml

Public Class StileAndRailDoor
    Inherits AAdvacnedDrawingParametric


#Region " Variables "

    ''' <summary>
    ''' Offset copy of the door outline that bounds the slabs and interlocks; Recalculate rebuilds
    ''' it each time, and loading can fill it as a GeneralShapeParametric.
    ''' </summary>
    Private oInsideContainer As AAdvacnedDrawingParametric
    ''' <summary>
    ''' Target slab count, starting at 1, so the constructor's regeneration creates one slab and no
    ''' interlocks.
    ''' </summary>
    Private iSlabCount As Integer = 1
    Private oSlabs As New List(Of StileAndRailSlab)
    Private oInterlocks As New List(Of AAdvacnedDrawingParametric)
    Private oParentDoorSystem As StileAndRailDoorSystem = Nothing

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        Me.DrawingSettings.LayerName = "Door"
        Me.DrawingSettings.LayerDrawOrder = 100
        Me.DrawingSettings.SelectionOrder = 100
        ' The specifications must exist before RegenerateInsideItems runs, because that method
        ' resizes their InterlockWidths array.
        Me.CalculationSpecifications = New StileAndRailDoorCalculationSpecifications(Me)
        Me.RegenerateInsideItems()
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        ' Goes through the property, so clearing the back-reference also raises a change
        ' notification.
        Me.ParentDoorSystem = Nothing
    End Sub

#End Region

#Region " Properties "

    Public Property SlabCount() As Integer
        Get
            Return Me.iSlabCount
        End Get
        Set(ByVal value As Integer)
            Me.iSlabCount = value
            ' Regeneration runs before the notification, so listeners see slab and interlock lists
            ' that already match the new count.
            Me.RegenerateInsideItems()
            Me.OnPropertyChanged("SlabCount")
        End Set
    End Property


    Public Property Slabs() As List(Of StileAndRailSlab)
        Get
            Return Me.oSlabs
        End Get
        Set(ByVal value As List(Of StileAndRailSlab))
            ' Replacing the list syncs iSlabCount straight from its count and bypasses
            ' RegenerateInsideItems, so the interlocks and InterlockWidths stay as they were.
            Me.oSlabs = value
            Me.OnPropertyChanged("Slabs")
            If Not Me.oSlabs Is Nothing Then
                Me.iSlabCount = Me.oSlabs.Count
                Me.OnPropertyChanged("SlabCount")
            End If
        End Set
    End Property

    Public Property Interlocks() As List(Of AAdvacnedDrawingParametric)
        Get
            Return Me.oInterlocks
        End Get
        Set(ByVal value As List(Of AAdvacnedDrawingParametric))
            Me.oInterlocks = value
            Me.OnPropertyChanged("Interlocks")
        End Set
    End Property

    Public Property ParentDoorSystem() As StileAndRailDoorSystem
        Get
            Return Me.oParentDoorSystem
        End Get
        Set(ByVal value As StileAndRailDoorSystem)
            Me.oParentDoorSystem = value
            Me.OnPropertyChanged("ParentDoorSystem")
        End Set
    End Property

    Private Property InsideContainer() As AAdvacnedDrawingParametric
        Get
            Return Me.oInsideContainer
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            Me.oInsideContainer = value
            Me.OnPropertyChanged("InsideContainer")
        End Set
    End Property

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SnRDoor
        End Get
    End Property

    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            Return SubUnitTypes.NotSpecified
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Adds or removes slabs so the list matches SlabCount. Every slab after the first brings one
    ''' interlock, which keeps interlocks one fewer than slabs.
    ''' </summary>
    Private Sub RegenerateInsideItems()
        ' Example: going from 1 to 3 slabs runs i = 1 and 2, adding two slabs and two interlocks.
        ' Going from 3 back to 1 removes two slabs from the end, then interlocks down to Max(0, 0)
        ' = 0. Equal counts change nothing, including the widths array.
        If Me.Slabs.Count <> Me.SlabCount Then
            If Me.SlabCount > Me.Slabs.Count Then
                For i As Integer = Me.Slabs.Count To Me.SlabCount - 1
                    Dim oSlab As New StileAndRailSlab
                    ' Gets the same shape-based flag that Recalculate later refreshes on every
                    ' slab.
                    oSlab.AutoGenerateFromShape = Me.ShouldAutoGenerateFromShape
                    oSlab.ParentDoor = Me
                    Me.Slabs.Add(oSlab)
                    Me.OnSubParametricAdded(Me, oSlab)

                    If i > 0 Then
                        Dim oInterlock As New GeneralShapeParametric
                        Me.Interlocks.Add(oInterlock)
                        Me.OnSubParametricAdded(Me, oInterlock)
                    End If
                Next
            Else
                ' Each removed slab and interlock is announced, as each added one is.
                Do While Me.Slabs.Count > Me.SlabCount
                    Dim oSlab As StileAndRailSlab = Me.Slabs(Me.Slabs.Count - 1)
                    Me.Slabs.RemoveAt(Me.Slabs.Count - 1)
                    Me.OnSubParametricRemoved(oSlab)
                Loop
                Do While Me.Interlocks.Count > Math.Max(Me.SlabCount - 1, 0)
                    Dim oInterlock As AAdvacnedDrawingParametric = Me.Interlocks(Me.Interlocks.Count - 1)
                    Me.Interlocks.RemoveAt(Me.Interlocks.Count - 1)
                    Me.OnSubParametricRemoved(oInterlock)
                Loop
            End If

            With Me.CalculationSpecifications
                ' Preserve keeps the existing widths and gives any new entries 0.0. With no
                ' interlocks the upper bound is -1, which yields an empty array.
                ReDim Preserve .InterlockWidths(Me.Interlocks.Count - 1)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Returns False for the listed outline shapes and True for every other Shape value; slabs use
    ''' it as their AutoGenerateFromShape setting.
    ''' </summary>
    Private Overloads Function ShouldAutoGenerateFromShape() As Boolean
        Dim bReturn As Boolean = True
        Select Case Me.Shape
            Case ExtendedShapes.Rectangle, ExtendedShapes.ExtendedEyebrow, ExtendedShapes.ExtendedAsymmetricalEyebrow, _
                ExtendedShapes.ExtendedQuarterEyebrow, ExtendedShapes.ExtendedHalfRound, ExtendedShapes.ExtendedQuarterRound, ExtendedShapes.ExtendedRightTriangle, _
                ExtendedShapes.ClippedCorner, ExtendedShapes.ExtendedEllipse, ExtendedShapes.ExtendedQuarterEllipse, _
                ExtendedShapes.ExtendedQuarterEllipticalMajorEyebrow
                bReturn = False
        End Select
        Return bReturn
    End Function

    ''' <summary>
    ''' Returns the same value as the ParentDoorSystem property, which is Nothing when no system is
    ''' attached.
    ''' </summary>
    Public Function GetParentDoorSystem() As StileAndRailDoorSystem
        If Not IsNothing(Me.ParentDoorSystem) Then
            Return Me.ParentDoorSystem
        End If
        Return Nothing
    End Function


    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        If HistoryEnabled Then
            ' Logs a history entry only when HistoryEnabled is set, before any geometry changes.
            Me.AddPkLogEntry(Me.CreatePkLogEntry(Me.GetType().Name.ToString, Me.ReportSubUnitInfo, "Recalculate"))
        End If

        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)


        Dim CurrentLeft As Double, SlabTotalWidth As Double, TotalInterlockWidth As Double
        Dim bAutoCalculateShape As Boolean = Me.AutoCalculateShape
        ' AutoCalculateShape is forced True only while the offset shape is generated, then
        ' restored, so the caller's setting survives the recalculation.
        Me.AutoCalculateShape = True
        Me.InsideContainer = Me.GenerateOffsetShape(Me.CalculationSpecifications.FrameToSlabOffsets)
        Me.AutoCalculateShape = bAutoCalculateShape

        'get the total starting interlock width
        TotalInterlockWidth = 0
        For k As Integer = 0 To Me.Interlocks.Count - 1
            ' The stored widths are used only when the array length matches the interlock count;
            ' otherwise every interlock falls back to 0.5.
            If Me.CalculationSpecifications.InterlockWidths.Length = Me.Interlocks.Count Then
                Me.Interlocks(k).Width = Me.CalculationSpecifications.InterlockWidths(k)
            Else
                Me.Interlocks(k).Width = 0.5
            End If
            TotalInterlockWidth += Me.Interlocks(k).Width
        Next


        'get the total starting slab width
        CurrentLeft = Me.InsideContainer.StartX
        ' Example: a container 40 wide at StartX 2 with two interlocks of 0.5 gives (40 - 1) / 3 =
        ' 13 per slab. The interlocks then start at 15 and 28.5, and the last slab runs from 29 to
        ' 42.
        SlabTotalWidth = (Me.InsideContainer.Width - TotalInterlockWidth) / Me.Slabs.Count


        For i As Integer = 0 To Me.Interlocks.Count - 1
            ' Each interlock begins as a rectangle extending 100 past both ends of the door's
            ' vertical extent, so it fully crosses the container before being clipped.
            Me.Interlocks(i).Shape = ExtendedShapes.Rectangle
            Me.Interlocks(i).StartY = Me.StartY - 100
            Me.Interlocks(i).Height = Me.Height + 200

            CurrentLeft += SlabTotalWidth
            Me.Interlocks(i).StartX = CurrentLeft
            CurrentLeft += Me.Interlocks(i).Width

            ' The first recalculation builds the rectangle's geometry so it can be intersected. If
            ' the intersection with the container returns an object, the interlock takes that
            ' trimmed shape and recalculates again; otherwise it keeps the full rectangle.
            Me.Interlocks(i).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

            Dim oInsideObject As AAdvacnedDrawingParametric
            oInsideObject = Me.Interlocks(i).GetIntersectionObject(Me.InsideContainer)
            If Not IsNothing(oInsideObject) Then
                Me.Interlocks(i).SimpleCopyFromExisting(oInsideObject)
                Me.Interlocks(i).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
        Next


        Dim oInnerPoint As PointD

        For i As Integer = 0 To Me.Slabs.Count - 1


            ' Refreshed on every pass, so a Shape change after the slabs were created still
            ' reaches them.
            Me.Slabs(i).AutoGenerateFromShape = ShouldAutoGenerateFromShape()


            Dim oSlabParentItems As New List(Of IComponent)

            ' A slab's boundary is the container's reversed components, plus the interlock to its
            ' left (when i > 0) and the interlock to its right (when it is not the last slab).
            oSlabParentItems.AddRange(Me.InsideContainer.GetReversedComponents)
            'interlocks are combining with the edge of the door for the main shape.

            If i > 0 Then oSlabParentItems.AddRange(Me.Interlocks(i - 1).Components)
            If i > 0 Then
                ' The fill seed is the previous interlock's right-bottom corner, or the
                ' container's bottom-left corner for the first slab.
                oInnerPoint = SharedLibrary.DrawingHelpers.GetRightBottomPoint(Me.Interlocks(i - 1).GetAllVerticies)
            Else
                oInnerPoint = SharedLibrary.DrawingHelpers.GetBottomLeftPoint(Me.InsideContainer.GetAllVerticies)
            End If
            'moving the point up and to the side slightly to make sure there is an intersection; it's hard to make sure that there will be an intersection without nudging the slabs just a little. once the intersection is creater, everything gets more forgiving.
            oInnerPoint.X += 0.01
            oInnerPoint.Y += 0.01
            If i < Me.Slabs.Count - 1 Then oSlabParentItems.AddRange(Me.Interlocks(i).Components)

            'following arguments are (components, startpoint)
            Dim oSlab As AAdvacnedDrawingParametric = Me.Slabs(i).GetFilledObject(oSlabParentItems.ToArray, New PointD(oInnerPoint.X, oInnerPoint.Y))

            ' When no filled region is found, the slab keeps whatever geometry it already had.
            If Not IsNothing(oSlab) Then
                Me.Slabs(i).SimpleCopyFromExisting(oSlab)
                Me.Slabs(i).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
            End If
        Next
        ' Only recalculations not driven by the parent go up to the door system, and they are
        ' marked FromChild, so a top-down pass does not bounce back upward.
        If Not RecalculationDirection = RecalculationDirections.FromParent Then
            If Not IsNothing(Me.ParentDoorSystem) Then
                Me.ParentDoorSystem.Recalculate(RecalculationSource, Me, RecalculationDirections.FromChild)
            End If
        End If
    End Sub

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oAL As New ArrayList()
        oAL.AddRange(MyBase.DrawMeLayers(oALLayers))
        ' This outline uses FrameToInsideFrameOffsets, unlike the inside container, which
        ' Recalculate builds from FrameToSlabOffsets.
        oAL.AddRange(Me.GenerateOffsetShape(CalculationSpecifications.FrameToInsideFrameOffsets).DrawMeLayers(oALLayers))
        ' Child geometry is added only when DrawChildrenParametrics is set. Slabs come before
        ' interlocks, and any child that is not ValidForDrawing is skipped.
        If Me.DrawChildrenParametrics Then
            For Each oSlab As StileAndRailSlab In Me.Slabs
                If oSlab.ValidForDrawing Then oAL.AddRange(oSlab.DrawMeLayers(oALLayers))
            Next
            For Each oInterlock As AAdvacnedDrawingParametric In Me.Interlocks
                If oInterlock.ValidForDrawing Then oAL.AddRange(oInterlock.DrawMeLayers(oALLayers))
            Next
        End If

        Return oAL
    End Function


#End Region

#Region " Serialization "

    ''' <summary>
    ''' Shadows the base property with the door-specific type, so InterlockWidths and the offset
    ''' settings are reachable without casting; the value is stored on the base.
    ''' </summary>
    Public Shadows Property CalculationSpecifications() As StileAndRailDoorCalculationSpecifications
        Get
            Return MyBase.CalculationSpecifications
        End Get
        Set(ByVal value As StileAndRailDoorCalculationSpecifications)
            MyBase.CalculationSpecifications = value
        End Set
    End Property
    ''' <summary>
    ''' Writes InsideContainer only when it exists, then SlabCount as an attribute, then Slabs and
    ''' Interlocks as wrapper elements. Each child's own serialization is written raw inside its
    ''' wrapper.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        If Not IsNothing(Me.oInsideContainer) Then
            Writer.WriteStartElement("InsideContainer")
            Writer.WriteRaw(Me.oInsideContainer.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        Writer.WriteStartElement("SlabCount")
        Writer.WriteAttributeString(Me.SerializationAttributeValue, Me.iSlabCount.ToString)
        Writer.WriteEndElement()

        Writer.WriteStartElement("Slabs")
        For Each oSlab As StileAndRailSlab In Me.oSlabs
            Writer.WriteRaw(oSlab.GetSerialization(ForStandard, ForHashCode))
        Next
        Writer.WriteEndElement()

        Writer.WriteStartElement("Interlocks")
        For Each oInterlock As AAdvacnedDrawingParametric In Me.oInterlocks
            Writer.WriteRaw(oInterlock.GetSerialization(ForStandard, ForHashCode))
        Next
        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Dispatches on the element name and hands unknown names to the base class. Messages from
    ''' child loads are concatenated into the returned string.
    ''' </summary>
    Public Overloads Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sRet As String = ""
        Select Case SourceNode.Name
            Case "InsideContainer"
                ' The container's serialization is read from the first child of the wrapper
                ' element.
                If IsNothing(Me.oInsideContainer) Then Me.oInsideContainer = New GeneralShapeParametric
                Me.oInsideContainer.LoadSerialization(SourceNode.FirstChild, CheckPKUpdate)
            Case "SlabCount"
                If FoundStandardValue.Length > 0 Then
                    ' Sets the field directly, with no regeneration; an empty value leaves the
                    ' count unchanged, and non-numeric text makes Integer.Parse throw.
                    Me.iSlabCount = Integer.Parse(FoundStandardValue)
                End If
            Case "Slabs"
                Me.oSlabs.Clear()
                For Each slabNode As XmlNode In SourceNode.ChildNodes
                    Dim oSlab As New StileAndRailSlab
                    ' ParentDoor is set before loading so the slab is attached during its own
                    ' load; AutoGenerateFromShape is left for Recalculate to set.
                    oSlab.ParentDoor = Me
                    sRet &= oSlab.LoadSerialization(slabNode, CheckPKUpdate)
                    Me.oSlabs.Add(oSlab)
                Next
            Case "Interlocks"
                Me.oInterlocks.Clear()
                For Each imNode As XmlNode In SourceNode.ChildNodes
                    ' Every saved interlock is rebuilt as a GeneralShapeParametric, the same type
                    ' RegenerateInsideItems creates.
                    Dim oInterlock As New GeneralShapeParametric
                    sRet &= oInterlock.LoadSerialization(imNode, CheckPKUpdate)
                    Me.oInterlocks.Add(oInterlock)
                Next
            Case Else
                sRet &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return sRet

    End Function

    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        ' Order is base children, then the inside container, slabs and interlocks; with
        ' SearchRecursively, each child's descendants follow directly after that child.
        Dim oReturn As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        If Not IsNothing(Me.oInsideContainer) Then
            oReturn.Add(Me.oInsideContainer)
            If SearchRecursively Then oReturn.AddRange(Me.oInsideContainer.GetChildADPs(SearchRecursively))
        End If
        For Each oSlab As StileAndRailSlab In Me.oSlabs
            oReturn.Add(oSlab)
            If SearchRecursively Then oReturn.AddRange(oSlab.GetChildADPs(SearchRecursively))
        Next
        For Each oInt As AAdvacnedDrawingParametric In Me.oInterlocks
            oReturn.Add(oInt)
            If SearchRecursively Then oReturn.AddRange(oInt.GetChildADPs(SearchRecursively))
        Next
        Return oReturn.ToArray
    End Function

#End Region

End Class
