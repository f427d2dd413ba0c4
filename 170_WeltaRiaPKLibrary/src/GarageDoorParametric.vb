' Parametric drawing of a garage door that splits the area inside its frame into stacked panels.
' GenerateFromWindow fills the Panels list from the window's door sub-units and must run before
' Recalculate. Recalculate shrinks the outline by FrameToPanelOffsets, then cuts the inner shape
' with thin rectangles sized by each panel's share of the total FillProportion. At each cut the
' lower piece goes to a panel and the rest is cut again. DrawMeLayers draws the door's own layers
' first, then each panel's layers.
Imports System.ComponentModel


Public Class GarageDoorParametric
  Inherits WeltaRia.PKLibrary.AAdvacnedDrawingParametric

#Region " Class Level Variables "
  ''' <summary>
  ''' List order matters: Recalculate hands out pieces from the smallest StartY upward in this
  ''' order, and the last item gets whatever is left.
  ''' </summary>
  Private oPanels As New BindingList(Of GarageDoorPanelParametric)
  ''' <summary>
  ''' Insets for the four sides of the frame, 0.25 each by default, passed to GenerateOffsetShape.
  ''' </summary>
  Private oFrameToPanelOffsets As New InfoObjects.OffsetSettings(0.25, 0.25, 0.25, 0.25)
  ''' <summary>
  ''' Height of the gap cut between neighbouring panels; the gap is centred on each boundary.
  ''' </summary>
  Private dSpaceBetweenPanels As Double = 0.2
  Private oInsideFrameADP As AAdvacnedDrawingParametric = Nothing
#End Region

#Region " Constructors "

#End Region

#Region " Properties "
  Public ReadOnly Property Panels As BindingList(Of GarageDoorPanelParametric)
    Get
      Return oPanels
    End Get
  End Property

  Public Property FrameToPanelOffsets As InfoObjects.OffsetSettings
    Get
      Return oFrameToPanelOffsets
    End Get
    Set(value As InfoObjects.OffsetSettings)
      If oFrameToPanelOffsets <> value Then
        oFrameToPanelOffsets = value
        OnPropertyChanged("FrameToPanelOffsets")
      End If
    End Set
  End Property

  Public Property SpaceBetweenPanels As Double
    Get
      Return dSpaceBetweenPanels
    End Get
    Set(value As Double)
      If dSpaceBetweenPanels <> value Then
        dSpaceBetweenPanels = value
        OnPropertyChanged("SpaceBetweenPanels")
      End If
    End Set
  End Property

  Protected Property InsideFrameADP As AAdvacnedDrawingParametric
    Get
      Return oInsideFrameADP
    End Get
    Set(value As AAdvacnedDrawingParametric)
      If oInsideFrameADP IsNot value Then
        oInsideFrameADP = value
        OnPropertyChanged("InsideFrameADP")
      End If
    End Set
  End Property
#End Region

#Region " Methods "
  Public Overrides Sub GenerateFromWindow(ByVal SourceWindow As WeltaRia.AWindow)
    MyBase.GenerateFromWindow(SourceWindow)

    'Do I need to tag the window to let it know who owns it???
    Panels.Clear()
    ' Only sub-units of type Door become panels. A sub-unit that already has an ADP keeps it, and
    ' that ADP must be a GarageDoorPanelParametric or DirectCast throws.
    For Each oChildSW As WeltaRia.AWindow In SourceWindow.SubUnits.GetByType(WeltaRia.SubUnitTypes.Door)
      If oChildSW.ADP Is Nothing Then
        Dim oNewPanel As New GarageDoorPanelParametric
        ' The links are set in both directions: panel to door, window to panel, and panel to
        ' window.
        oNewPanel.ParentDoor = Me

        oChildSW.ADP = oNewPanel
        oNewPanel.AssignedWindow = oChildSW
      End If

      Panels.Add(DirectCast(oChildSW.ADP, GarageDoorPanelParametric))
    Next
  End Sub

  Public Overrides Sub Recalculate(RecalculationSource As AAdvacnedDrawingParametric, LastRecalculationSource As AAdvacnedDrawingParametric, RecalculationDirection As RecalculationDirections)
    MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    InsideFrameADP = GenerateOffsetShape(FrameToPanelOffsets)

    Dim dTotalFillProportion As Double = 0.0
    For Each oGDP As GarageDoorPanelParametric In Panels
      dTotalFillProportion += oGDP.FillProportion
    Next

    Dim oInsideADP As AAdvacnedDrawingParametric = InsideFrameADP
    Dim dRunningInsideMinY As Double = InsideFrameADP.StartY
    For Each oGDP As GarageDoorPanelParametric In Panels
      ' Every panel except the last is cut off the remaining shape; the last one takes that shape
      ' whole.
      If Panels.IndexOf(oGDP) < Panels.Count - 1 Then
        Dim dPanelFillProportion As Double = oGDP.FillProportion / dTotalFillProportion
        Dim oGeoShape As New GeneralShapeParametric
        oGeoShape.StartX = InsideFrameADP.StartX
        ' Example: inside StartY 0, Height 10, weights 1,1,2 (total 4), spacing 0.2. The first cut
        ' spans 2.4 to 2.6 (0 + 10*0.25 - 0.1), and the running Y becomes 2.5. The second cut
        ' starts at 2.5 + 2.5 - 0.1 = 4.9, and the last panel gets what lies above 5.1.
        oGeoShape.StartY = dRunningInsideMinY + InsideFrameADP.Height * dPanelFillProportion - SpaceBetweenPanels / 2.0
        oGeoShape.Width = InsideFrameADP.Width
        oGeoShape.Height = SpaceBetweenPanels
        oGeoShape.Shape = InfoObjects.ExtendedShapes.Rectangle
        oGeoShape.Recalculate()

        Dim dListOfPoints As New List(Of PointD)
        ' The current remaining shape is split by the gap rectangle; only a result of exactly two
        ' pieces is used.
        Dim oChildADPs() As AAdvacnedDrawingParametric = oInsideADP.GetSubdividedADP(oGeoShape, 0.01, dListOfPoints)
        If oChildADPs.Length = 2 Then
          ' The piece with the smaller StartY goes to this panel, and the other piece becomes the
          ' shape cut in the next pass.
          If oChildADPs(0).StartY < oChildADPs(1).StartY Then
            oGDP.SimpleCopyFromExisting(oChildADPs(0))
            oGDP.Recalculate()
            oInsideADP = oChildADPs(1)
          Else
            oGDP.SimpleCopyFromExisting(oChildADPs(1))
            oGDP.Recalculate()
            oInsideADP = oChildADPs(0)
          End If
          ' The running Y advances by the full share, not by the height of the piece, so the gap
          ' widths never shift later boundaries.
          dRunningInsideMinY += InsideFrameADP.Height * dPanelFillProportion
        Else
          'Screw it... Leave the GDP where it started!
        End If
      Else
        oGDP.SimpleCopyFromExisting(oInsideADP)
        oGDP.Recalculate()
      End If
    Next
    OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
  End Sub

  Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
    'The first layer should be your lines/shapes
    Dim alRet As New ArrayList(MyBase.DrawMeLayers(oALLayers))
    'If you have doors/windows, then draw them here...

    If DrawChildrenParametrics Then
      For Each oGDP As GarageDoorPanelParametric In Panels
        alRet.AddRange(oGDP.DrawMeLayers(oALLayers))
      Next
    End If


    Return alRet
  End Function

  ''' <summary>
  ''' Panels are added by reference, not cloned, so the copy and the source share the same panel
  ''' objects; InsideFrameADP is not copied and is rebuilt by Recalculate.
  ''' </summary>
  Public Overloads Sub CopyFromExisting(ByVal SourceObject As GarageDoorParametric)
    MyBase.CopyFromExisting(SourceObject)
    Me.FrameToPanelOffsets = SourceObject.FrameToPanelOffsets
    Me.SpaceBetweenPanels = SourceObject.SpaceBetweenPanels

    Me.oPanels.Clear()
    For Each oOldGDP As GarageDoorPanelParametric In SourceObject.Panels
      Me.oPanels.Add(oOldGDP)
    Next

  End Sub

  Public Function Clone() As GarageDoorParametric
    Dim oRet As New GarageDoorParametric
    oRet.CopyFromExisting(Me)
    Return oRet
  End Function
#End Region

End Class
