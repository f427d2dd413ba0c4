Public Class Louver
  Inherits Parametric

#Region "Class-Level Constants"

  Private Const LAYER_NAME_OUTSIDE_OF_FRAME As String = "Outside Frame"
  Private Const LAYER_NAME_GLASS As String = "Glass"
  Private Const LAYER_NAME_LOUVER As String = "Louver"
  Private Const LAYER_NAME_DAYLIGHT As String = "Daylight Opening"
  Private Const LAYER_NAME_DETAIL As String = "Louver Detail"
  Private Const LAYER_NAME_OPERATION As String = "Operation"
  Private Const LAYER_NAME_ADDITIONAL_DETAIL As String = "Inside Of Frame"
  ''' <summary>
  ''' Rounding step for the left arc centre, 1/128 of a unit.
  ''' </summary>
  Private Const ROUND_TOLERANCE As Single = 0.0078125F

#End Region

#Region "Enumerations"

  Private Enum DetailTypes As Integer
    NotSet
    None
    Rectangle
    Arc
  End Enum

  Private Enum Materials As Integer
    NotSet
    Glass
    Other
  End Enum

#End Region

#Region "Class Method Overrides"

  Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
    ' A new helper is made on each call, so every cached parameter is re-read on each draw.
    Dim oHelper As New LouverHelper(m_AL)

    oALLayers.Add(oHelper.DrawFrame)

    Dim oLayer As DorroTo.RenderControl.Primes.LayerContainer

    ' This runs for every material. It also resizes or empties the glass list, and DrawGlass
    ' relies on the geometry it sets. ByRef lets ValidateGlass replace the list.
    oHelper.UpdateGlass(Me.glass)

    If oHelper.LouverMaterial = Materials.Glass Then
      oALLayers.AddRange(oHelper.DrawGlass(Me.glass))
    ElseIf oHelper.LouverMaterial = Materials.Other Then
      oALLayers.Add(oHelper.DrawLouvers)
    End If

    oLayer = oHelper.DrawDetail
    ' DrawDetail and DrawInsideOfFrame return Nothing when they have no primes, so no empty
    ' layer is added.
    If oLayer IsNot Nothing Then oALLayers.Add(oLayer)

    oLayer = oHelper.DrawInsideOfFrame
    If oLayer IsNot Nothing Then oALLayers.Add(oLayer)

    ' This layer is added even when the egress count exceeds the louver count; it is then empty.
    If oHelper.EgressLouverCount > 0 Then oALLayers.Add(oHelper.DrawEgressOperation)

    ' Layers are added to oALLayers in this order: frame, glass or louvers, detail,
    ' inside-of-frame bands, operation. The returned list is always empty, so callers must read
    ' oALLayers.
    Return New System.Collections.ArrayList
  End Function

#End Region

#Region "Louver Helper Class"

  Private Class LouverHelper

#Region "Member Variables"

    Private m_alParametricItems As ParametricItemList = Nothing
    ''' <summary>
    ''' Single.MinValue marks a value not yet read. Each property loads its value on first use and
    ''' keeps it for the life of the helper.
    ''' </summary>
    Private m_fStartX As Single = Single.MinValue
    Private m_fStartY As Single = Single.MinValue
    Private m_fFrameWidth As Single = Single.MinValue
    Private m_fFrameHeight As Single = Single.MinValue
    Private m_fGlassSideOffset As Single = Single.MinValue
    Private m_fGlassSillOffset As Single = Single.MinValue
    Private m_fGlassHeadOffset As Single = Single.MinValue
    Private m_fDloSideOffset As Single = Single.MinValue
    Private m_fDloSillOffset As Single = Single.MinValue
    Private m_fDloHeadOffset As Single = Single.MinValue
    Private m_fGlass2SashSideOffset As Single = Single.MinValue
    Private m_fGlass2SashSillOffset As Single = Single.MinValue
    Private m_fGlass2SashHeadOffset As Single = Single.MinValue
    Private m_fDBG As Single = Single.MinValue
    Private m_fDetailWidth As Single = Single.MinValue
    Private m_fDetailHeight As Single = Single.MinValue
    Private m_eDetailType As DetailTypes = DetailTypes.NotSet
    ''' <summary>
    ''' -1 marks counts not yet read.
    ''' </summary>
    Private m_iLouverCount As Integer = -1
    Private m_iEgressLouverCount As Integer = -1
    Private m_eMaterial As Materials = Materials.NotSet
    Private m_lLouvers As IList(Of Rectangle) = Nothing
    Private m_lAdditionalDetails As IList(Of Offsets) = Nothing

#End Region

#Region "Constructor(s), Finalizer, and Dispose"

    Public Sub New(ByVal parametricItems As ParametricItemList)
      m_alParametricItems = parametricItems
      ' Louver geometry is fixed at construction. UpdateGlass and every Draw method share this
      ' list.
      m_lLouvers = CalculateLouvers()
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property StartX() As Single
      Get
        If m_fStartX = Single.MinValue Then m_fStartX = CSng(m_alParametricItems("StartX").f)
        Return m_fStartX
      End Get
    End Property

    Public ReadOnly Property StartY() As Single
      Get
        If m_fStartY = Single.MinValue Then m_fStartY = CSng(m_alParametricItems("StartY").f)
        Return m_fStartY
      End Get
    End Property

    Public ReadOnly Property FrameWidth() As Single
      Get
        If m_fFrameWidth = Single.MinValue Then m_fFrameWidth = CSng(m_alParametricItems("Frame Width").f)
        Return m_fFrameWidth
      End Get
    End Property

    Public ReadOnly Property FrameHeight() As Single
      Get
        If m_fFrameHeight = Single.MinValue Then m_fFrameHeight = CSng(m_alParametricItems("Frame Height").f)
        Return m_fFrameHeight
      End Get
    End Property

    Public ReadOnly Property LouverSideOffset() As Single
      Get
        If m_fGlassSideOffset = Single.MinValue Then m_fGlassSideOffset = CSng(m_alParametricItems("Glass Side Offset").f)
        Return m_fGlassSideOffset
      End Get
    End Property

    Public ReadOnly Property LouverSillOffset() As Single
      Get
        If m_fGlassSillOffset = Single.MinValue Then m_fGlassSillOffset = CSng(m_alParametricItems("Glass Sill Offset").f)
        Return m_fGlassSillOffset
      End Get
    End Property

    Public ReadOnly Property LouverHeadOffset() As Single
      Get
        If m_fGlassHeadOffset = Single.MinValue Then m_fGlassHeadOffset = CSng(m_alParametricItems("Glass Head Offset").f)
        Return m_fGlassHeadOffset
      End Get
    End Property

    Public ReadOnly Property DaylightOpeningSideOffset() As Single
      Get
        If m_fDloSideOffset = Single.MinValue Then m_fDloSideOffset = CSng(m_alParametricItems("Daylight Opening Side Offset from Glass").f)
        Return m_fDloSideOffset
      End Get
    End Property

    Public ReadOnly Property DaylightOpeningSillOffset() As Single
      Get
        If m_fDloSillOffset = Single.MinValue Then m_fDloSillOffset = CSng(m_alParametricItems("Daylight Opening Sill Offset from Glass").f)
        Return m_fDloSillOffset
      End Get
    End Property

    Public ReadOnly Property DaylightOpeningHeadOffset() As Single
      Get
        If m_fDloHeadOffset = Single.MinValue Then m_fDloHeadOffset = CSng(m_alParametricItems("Daylight Opening Head Offset from Glass").f)
        Return m_fDloHeadOffset
      End Get
    End Property

    Public ReadOnly Property DistanceBetweenLouvers() As Single
      Get
        If m_fDBG = Single.MinValue Then m_fDBG = CSng(m_alParametricItems("Distance Between Glass").f)
        Return m_fDBG
      End Get
    End Property

    Public ReadOnly Property DetailType() As DetailTypes
      Get
        ' Text that does not name a DetailTypes member, ignoring case, falls back to None, which
        ' draws no detail.
        If m_eDetailType = DetailTypes.NotSet _
            AndAlso (Not [Enum].TryParse(Of DetailTypes)(CType(m_alParametricItems("LouverDetail").sB, String), True, m_eDetailType)) Then
          m_eDetailType = DetailTypes.None
        End If
        Return m_eDetailType
      End Get
    End Property

    Public ReadOnly Property DetailWidth() As Single
      Get
        If m_fDetailWidth = Single.MinValue Then m_fDetailWidth = CSng(m_alParametricItems("DetailWidth").f)
        Return m_fDetailWidth
      End Get
    End Property

    Public ReadOnly Property DetailHeight() As Single
      Get
        If m_fDetailHeight = Single.MinValue Then m_fDetailHeight = CSng(m_alParametricItems("DetailHeight").f)
        Return m_fDetailHeight
      End Get
    End Property

    Public ReadOnly Property LouverCount() As Integer
      Get
        If m_iLouverCount < 0 Then
          ' CInt rounds to nearest with ties to even, so 2.5 becomes 2. A negative count clamps
          ' to 0, which yields no louvers.
          m_iLouverCount = CInt(m_alParametricItems("LouverCount").f)
          If m_iLouverCount < 0 Then m_iLouverCount = 0
        End If
        Return m_iLouverCount
      End Get
    End Property

    Public ReadOnly Property LouverMaterial() As Materials
      Get
        If m_eMaterial = Materials.NotSet _
            AndAlso (Not [Enum].TryParse(Of Materials)(CType(m_alParametricItems("LouverMaterial").sB, String), True, m_eMaterial)) Then
          m_eMaterial = Materials.Glass
        End If
        Return m_eMaterial
      End Get
    End Property

    Public ReadOnly Property EgressLouverCount() As Integer
      Get
        If m_iEgressLouverCount < 0 Then
          Dim pEgressLouvers As ParametricItem = m_alParametricItems("EgressLouverCount")
          ' This parameter may be absent. The count then stays -1 and clamps to 0.
          If pEgressLouvers IsNot Nothing Then m_iEgressLouverCount = CInt(pEgressLouvers.f)
          If m_iEgressLouverCount < 0 Then m_iEgressLouverCount = 0
        End If
        Return m_iEgressLouverCount
      End Get
    End Property

    Public ReadOnly Property AdditionalDetails() As IList(Of Offsets)
      Get
        If (m_lAdditionalDetails Is Nothing) Then
          m_lAdditionalDetails = New List(Of Offsets)
          Dim oOffset As Offsets
          Dim pTemp As ParametricItem
          Dim iCount As Integer = 1
          ' Produces labels such as "Additional Detail 2 Sill Offset".
          Const ADDITIONAL_DETAIL_LABEL_BASE = "Additional Detail {0} {1} Offset"
          Dim strLabel As String
          Dim bAddedAdditionalDetail As Boolean = True

          ' Scans groups numbered 1, 2, 3 and so on, and stops at the first group that is not
          ' fully defined. A gap ends the list, so later groups are ignored, and the failing
          ' group is never added.
          Do

            oOffset = New Offsets
            oOffset.Name = String.Format("Additional Detail {0}", iCount)

            For i As Integer = 0 To 4
              strLabel = String.Empty
              Select Case i
                Case 0
                  strLabel = String.Format(ADDITIONAL_DETAIL_LABEL_BASE, iCount, "Sill")
                Case 1
                  strLabel = String.Format(ADDITIONAL_DETAIL_LABEL_BASE, iCount, "Head")
                Case 2
                  strLabel = String.Format(ADDITIONAL_DETAIL_LABEL_BASE, iCount, "Side")
                Case 3
                  strLabel = String.Format(ADDITIONAL_DETAIL_LABEL_BASE, iCount, "Left Side")
                Case 4
                  strLabel = String.Format(ADDITIONAL_DETAIL_LABEL_BASE, iCount, "Right Side")
              End Select

              pTemp = m_alParametricItems(strLabel)
              If pTemp IsNot Nothing Then
                Select Case i
                  Case 0 : oOffset.Bottom = CSng(pTemp.f)
                  Case 1 : oOffset.Top = CSng(pTemp.f)
                  ' Side sets both sides. Left Side and Right Side are read after it, so either
                  ' one overrides Side for its own side.
                  Case 2 : oOffset.RightSide = CSng(pTemp.f) : oOffset.LeftSide = oOffset.RightSide
                  Case 3 : oOffset.LeftSide = CSng(pTemp.f)
                  Case 4 : oOffset.RightSide = CSng(pTemp.f)
                End Select
              End If
            Next

            ' Valid needs all four offsets set, either through Side or through both Left Side
            ' and Right Side.
            If oOffset.Valid Then
              m_lAdditionalDetails.Add(oOffset)
            Else
              bAddedAdditionalDetail = False
            End If

            iCount += 1

          Loop Until Not bAddedAdditionalDetail
        End If
        Return m_lAdditionalDetails
      End Get
    End Property

#End Region

#Region "Public Instance Methods"

    ''' <summary>Returns a LayerContainer with the outside of the frame.</summary>
    Public Function DrawFrame() As DorroTo.RenderControl.Primes.LayerContainer
      Dim oFrame As New Controls.RenderControl.Primes.LayerContainer(LAYER_NAME_OUTSIDE_OF_FRAME)

      oFrame.AddPrime(DrawRectangleRegen(Controls.RenderControl.Primes.PrimeFill.Black, StartX, StartY, FrameWidth, FrameHeight))

      Return oFrame
    End Function

    ''' <summary>Updates the source GlassList to contain the correct number items. Adjusts the geometry of each Glass object and updates its Daylight Segments.</summary>
    Public Sub UpdateGlass(ByRef allGlass As GlassList)
      ValidateGlass(allGlass)

      Dim oGlass As Glass
      Dim oLouver As Rectangle

      ' ValidateGlass ran first, so the counts match when the material is Glass. For any other
      ' material the list is empty and the loop is skipped.
      For i As Integer = 0 To allGlass.Count - 1
        oGlass = allGlass(i)
        oLouver = m_lLouvers(i)

        With oGlass
          .StartX = oLouver.StartX
          .StartY = oLouver.StartY
          .Width = oLouver.Width
          .Height = oLouver.Height

          ' The daylight opening is inset by the side offset on both sides, by the sill offset
          ' at the bottom and by the head offset at the top. For example, 32 x 13.25 glass with
          ' side 0.5, sill 0.25 and head 0.5 gives a 31 x 12.5 opening.
          .DOStartX = .StartX + DaylightOpeningSideOffset
          .DOStartY = .StartY + DaylightOpeningSillOffset
          .DOWidth = .Width - (2 * DaylightOpeningSideOffset)
          .DOHeight = .Height - DaylightOpeningHeadOffset - DaylightOpeningSillOffset
        End With

        ' This must follow the geometry update, because the segments are built from the new
        ' values.
        UpdateGlassSegments(oGlass)
      Next
    End Sub

    ''' <summary>Draws all of the Glass in the source list.</summary>
    Public Function DrawGlass(ByVal allGlass As GlassList) As System.Collections.ICollection
      ' There are two sets of layers being drawn because there are two sets of primes.
      Dim retLayers As New ArrayList(2)

      Dim oGlassLayer As New DorroTo.RenderControl.Primes.LayerContainer(LAYER_NAME_GLASS)
      Dim oDaylightLayer As New DorroTo.RenderControl.Primes.LayerContainer(LAYER_NAME_DAYLIGHT)

      ' Draw Glass.
      For Each oCurrGlass As Glass In allGlass
        oGlassLayer.AddPrime(DrawRectangleRegen(Controls.RenderControl.Primes.PrimeFill.Black, oCurrGlass.StartX, oCurrGlass.StartY, oCurrGlass.Width, oCurrGlass.Height))
      Next

      ' The glass layer comes before the daylight layer in the returned collection.
      retLayers.Add(oGlassLayer)

      ' Draw Daylight Opening.
      For Each oCurrGlass As Glass In allGlass
        oDaylightLayer.AddPrime(DrawRectangleRegen(Controls.RenderControl.Primes.PrimeFill.Blue, oCurrGlass.DOStartX, oCurrGlass.DOStartY, oCurrGlass.DOWidth, oCurrGlass.DOHeight))
      Next

      retLayers.Add(oDaylightLayer)

      Return retLayers
    End Function

    ''' <summary>Returns a LayerContainer with the Louvers.</summary>
    ''' <remarks>This is drawn if there is no Glass.  The Materials is checked in the Louver class.</remarks>
    Public Function DrawLouvers() As DorroTo.RenderControl.Primes.LayerContainer
      Dim oLouversLayerContainer As New DorroTo.RenderControl.Primes.LayerContainer(LAYER_NAME_LOUVER)

      For Each oCurrLouver As Rectangle In m_lLouvers
        oLouversLayerContainer.AddPrime(DrawRectangleRegen(Controls.RenderControl.Primes.PrimeFill.Black, oCurrLouver))
      Next

      Return oLouversLayerContainer
    End Function

    ''' <summary>Returns a LayerContainer with the Louver Detail.</summary>
    Public Function DrawDetail() As DorroTo.RenderControl.Primes.LayerContainer
      Dim oOutput As New DorroTo.RenderControl.Primes.LayerContainer(LAYER_NAME_DETAIL)
      Dim lDrawItems As List(Of Controls.RenderControl.Primes.ADrawItems)

      For Each oCurrLouver As Rectangle In m_lLouvers
        lDrawItems = Nothing

        Select Case DetailType
          Case DetailTypes.Rectangle
            lDrawItems = DrawDetailRectangle(oCurrLouver)
          Case DetailTypes.Arc
            lDrawItems = DrawDetailArc(oCurrLouver)
        End Select

        If lDrawItems IsNot Nothing Then
          For Each oCurrDrawItem As Controls.RenderControl.Primes.ADrawItems In lDrawItems
            oOutput.AddPrime(oCurrDrawItem)
          Next
        End If
      Next

      ' Returns Nothing when DetailType is None or there are no louvers.
      If oOutput.oPrimes.Count < 1 Then oOutput = Nothing

      Return oOutput
    End Function

    ''' <summary>Returns a LayerContainer with the Egress Operation.</summary>
    Public Function DrawEgressOperation() As DorroTo.RenderControl.Primes.LayerContainer
      Dim oLayerContainer As New DorroTo.RenderControl.Primes.LayerContainer(LAYER_NAME_OPERATION)

      ' The lines span louver 1 through EgressLouverCount, counting from the bottom. When there
      ' are fewer louvers than that, the layer stays empty.
      If m_lLouvers.Count >= EgressLouverCount Then
        Dim oBottomLouver As Rectangle = m_lLouvers(0)
        Dim oTopLouver As Rectangle = m_lLouvers(EgressLouverCount - 1)
        Dim fTopLouverCenterX As Single = oTopLouver.Width / 2 + oTopLouver.StartX

        ' Draws an inverted V. It runs from the bottom-left of the lowest louver to the top
        ' centre of the highest egress louver, then down to the bottom-right of the lowest
        ' louver.
        oLayerContainer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(oBottomLouver.StartX, oBottomLouver.StartY, fTopLouverCenterX, oTopLouver.StartY + oTopLouver.Height, 0.0F, System.Drawing.Color.White, 1S))
        oLayerContainer.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(fTopLouverCenterX, oTopLouver.StartY + oTopLouver.Height, oBottomLouver.StartX + oBottomLouver.Width, oBottomLouver.StartY, 0.0F, System.Drawing.Color.White, 1S))
      End If

      Return oLayerContainer
    End Function

    ''' <summary>Returns a LayerContainer with the upper and lower detail inside the frame.</summary>
    Public Function DrawInsideOfFrame() As DorroTo.RenderControl.Primes.LayerContainer
      Dim oLayerContainer As New DorroTo.RenderControl.Primes.LayerContainer(LAYER_NAME_ADDITIONAL_DETAIL)

      For Each oCurrOffset As Offsets In Me.AdditionalDetails
        ' Each band is the frame inset by its offsets. For example, a 36-wide frame with left 2
        ' and right 3 gives a band 31 wide starting at StartX + 2.
        oLayerContainer.AddPrime(DrawRectangleRegen(Controls.RenderControl.Primes.PrimeFill.Black, StartX + oCurrOffset.LeftSide, StartY + oCurrOffset.Bottom, FrameWidth - oCurrOffset.TotalHorizontal, FrameHeight - oCurrOffset.TotalVertical))
      Next

      ' Returns Nothing when no additional detail group is complete.
      If oLayerContainer.oPrimes.Count < 1 Then oLayerContainer = Nothing

      Return oLayerContainer
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>Returns the height of the total louver space on the frame.</summary>
    Private Function TotalLouverHeight() As Single
      ' Frame height less the head and sill offsets and the LouverCount - 1 gaps between
      ' louvers.
      Dim output As Single = FrameHeight

      output -= Me.LouverHeadOffset + Me.LouverSillOffset
      output -= Me.DistanceBetweenLouvers * (Me.LouverCount - 1)

      Return output
    End Function

    ''' <summary>Clears the source Glass's GlassSegments and DOSegments.  Then draws the Glass and Daylight Opening to populate the segment objects.</summary>
    Private Sub UpdateGlassSegments(ByVal sourceGlass As Glass)
      sourceGlass.GlassSegments.Clear()
      sourceGlass.DOSegments.Clear()
      sourceGlass.GlassSegments.AddRange(Rectangle.GetSegments(sourceGlass.StartX, sourceGlass.StartY, sourceGlass.Width, sourceGlass.Height))
      sourceGlass.DOSegments.AddRange(Rectangle.GetSegments(sourceGlass.DOStartX, sourceGlass.DOStartY, sourceGlass.DOWidth, sourceGlass.DOHeight))
    End Sub

    ''' <summary>Returns a List(Of Rectangle) of all the Louver's geometry.</summary>
    Private Function CalculateLouvers() As IList(Of Rectangle)
      ' Temporary dimensions used to draw the individual Louvers.
      Dim fLouverStartY As Single, fLouverHeight As Single, fLouverStartX As Single, fLouverWidth As Single

      ' Initialize the output to the appropriate size in an attempt to gain better performance.
      Dim oAllLouvers As New List(Of Rectangle)(Me.LouverCount)
      ' Declare and calculate the sum of the heights of all louvers summed together, and divided by the total number of louvers to calculate the height of each louver.
      Dim fLouverHeightPart As Single = Me.TotalLouverHeight / Me.LouverCount
      ' The Louver starts at the bottom of the frame.
      fLouverStartY = Me.StartY
      ' Louver starting x is the frame start x plus the louver offset.
      fLouverStartX = Me.StartX + Me.LouverSideOffset
      ' The louver width is the frame width less the offset added to the left and right.
      fLouverWidth = Me.FrameWidth - (Me.LouverSideOffset * 2.0F)

      ' Y grows upward from the sill. For example, FrameHeight 60, sill and head 2, gap 1 and 4
      ' louvers give louvers 13.25 high, starting at StartY + 2, 16.25, 30.5 and 44.75. The top
      ' one ends at StartY + 58, which leaves the head offset. With LouverCount 0 the loop never
      ' runs, so the list is empty even though the height division above is non-finite.
      For i As Integer = 0 To Me.LouverCount - 1
        Dim oCurrLouver As New Rectangle

        Select Case i
          Case 0
            ' For the first louver, the starting Y value is the frame start Y plus the sill offset.
            fLouverStartY += LouverSillOffset
          Case Else
            ' For all others, the starting Y is the previous starting Y plus the louver height and the distance between the louvers.
            fLouverStartY += fLouverHeightPart + Me.DistanceBetweenLouvers
        End Select

        ' Add the Louver's geometry to the List(Of Rectangle).
        oAllLouvers.Add(New Rectangle(fLouverStartX, fLouverStartY, fLouverWidth, fLouverHeightPart))
      Next

      Return oAllLouvers
    End Function

    ''' <summary>Validates the source GlassList to contain the correct number items.</summary>
    Private Sub ValidateGlass(ByRef allGlass As GlassList)
      ' ByRef, so a missing or replaced list reaches the caller.
      If allGlass Is Nothing Then allGlass = New GlassList

      If Me.LouverMaterial = Materials.Glass Then
        ' A wrong count discards every existing Glass object rather than adding or trimming. A
        ' list of the right size is kept as it is. Any non-glass material always leaves an empty
        ' list.
        If allGlass.Count <> Me.LouverCount Then
          allGlass.Clear()

          For i As Integer = 0 To Me.LouverCount - 1
            allGlass.Add(New Glass)
          Next
        End If
      ElseIf allGlass.Count <> 0 Then
        allGlass = New GlassList
      End If
    End Sub

#Region "Draw Detail Methods"

    ''' <summary>Draws a rectangle detail on each side of the Louver.</summary>
    ''' <param name="sourceLouver">The louver for which to draw the Details.</param>
    Private Function DrawDetailRectangle(ByVal sourceLouver As Rectangle) As List(Of Controls.RenderControl.Primes.ADrawItems)
      ' The Details are drawn as two rectangles. Each one is centered vertically on the Louver and at the end of the Louver.
      ' I declare and calculate the Detail X and Y coordinates. After drawing the Detail, the X coord is updated, and it is drawn again on the other side (the side not already drawn to).
      Dim fDetailXCoord As Single = sourceLouver.StartX
      ' Centres the detail vertically. For example, louver height 13.25 and detail height 3 give
      ' a y offset of 5.125.
      Dim fDetailYCoord As Single = sourceLouver.StartY + ((sourceLouver.Height - Me.DetailHeight) / 2)
      Dim oDrawItemCollection As New List(Of Controls.RenderControl.Primes.ADrawItems)(2)

      oDrawItemCollection.Add(DrawRectangleRegen(Controls.RenderControl.Primes.PrimeFill.Red, fDetailXCoord, fDetailYCoord, Me.DetailWidth, Me.DetailHeight))

      ' Update the X coordinate to draw it on the other side of the louver.
      fDetailXCoord = sourceLouver.StartX + sourceLouver.Width - Me.DetailWidth
      oDrawItemCollection.Add(DrawRectangleRegen(Controls.RenderControl.Primes.PrimeFill.Red, fDetailXCoord, fDetailYCoord, Me.DetailWidth, Me.DetailHeight))

      Return oDrawItemCollection
    End Function

    ''' <summary>Draws an arc detail on each side of the Louver.</summary>
    ''' <param name="sourceLouver">The louver for which to draw the Details.</param>
    Private Function DrawDetailArc(ByVal sourceLouver As Rectangle) As List(Of Controls.RenderControl.Primes.ADrawItems)
      ' The Arc detail is drawn, on each side of the louver, to be centered vertically on the louver and with a width equal to a specified distance (the Detail Width).
      ' From the center point, a line is drawn perpendicular to the louver's short side and a line is drawn diagonally to the louver's corner.
      ' This creates a right triangle whose hypotenuse is then used as the radius of the arc.
      Dim fArcRadius As Double = ((((sourceLouver.Height / 2.0F) ^ 2.0) + (Me.DetailWidth ^ 2.0)) / (2.0F * Me.DetailWidth))
      ' The radius above is for the circle through a chord of louver height with bulge depth
      ' DetailWidth: r = ((h/2)^2 + w^2) / (2w). For example, height 4 and width 1 give r = 2.5.
      ' A DetailWidth of zero gives an infinite radius.
      Dim fArcCenterY As Single = sourceLouver.StartY + (sourceLouver.Height / 2.0F)
      ' The centre sits r - w outside the left end, so the arc reaches w into the louver. In the
      ' example that is StartX - 1.5. This centre is rounded down using ROUND_TOLERANCE.
      Dim fArcCenterX As Single = CommonLibrary.GeneralMath.Round(CType(sourceLouver.StartX - fArcRadius + Me.DetailWidth, Single), ROUND_TOLERANCE, CommonLibrary.GeneralMath.RoundDirection.Down)
      ' Half-angle subtended by the louver height at the centre. In the example, atan(2 / 1.5)
      ' is about 53.13 degrees.
      Dim fArcAngleInRadians As Double = Math.Atan(((sourceLouver.Height / 2.0F) / (fArcRadius - Me.DetailWidth)))
      Dim fEndAngle As Single = CType(-fArcAngleInRadians * 180.0 / Math.PI, Single)
      Dim fSweep As Single = CType(fArcAngleInRadians * 180.0 / Math.PI, Single)
      Dim oDrawItemCollection As New List(Of Controls.RenderControl.Primes.ADrawItems)

      ' Draw the arc on the short side of the louver.
      oDrawItemCollection.Add(New Controls.RenderControl.Primes.DrawArc(fArcCenterX, fArcCenterY, CType(fArcRadius, Single), fEndAngle, fSweep, 0.0F, System.Drawing.Color.Black, 0S))

      ' The right arc mirrors the left one: its angles are taken from 180 degrees and its centre
      ' is r - w beyond the right end.
      fEndAngle = CType((Math.PI + fArcAngleInRadians) * 180.0 / Math.PI, Single)
      fSweep = CType((Math.PI - fArcAngleInRadians) * 180.0 / Math.PI, Single)
      fArcCenterX = CType(sourceLouver.StartX + sourceLouver.Width + fArcRadius - Me.DetailWidth, Single)

      ' Draw the other arc on the short side of the louver.
      oDrawItemCollection.Add(New Controls.RenderControl.Primes.DrawArc(fArcCenterX, fArcCenterY, CType(fArcRadius, Single), fEndAngle, fSweep, 0.0F, System.Drawing.Color.Black, 0S))

      Return oDrawItemCollection
    End Function

#End Region

#End Region

#Region "Protected Methods"

    Protected Shared Overloads Function DrawRectangleRegen(ByVal fillType As Controls.RenderControl.Primes.PrimeFill, ByVal startX As Single, ByVal startY As Single, ByVal width As Single, ByVal height As Single) As Controls.RenderControl.Primes.DrawRegion
      Dim oRectangle As New Controls.RenderControl.Primes.DrawRegion(fillType)

      ' Edges run left, top, right, then bottom, each starting where the previous one ended,
      ' which closes the region. GetSegments uses the same order.
      oRectangle.AddLine(startX, startY, startX, startY + height)
      oRectangle.AddLine(startX, startY + height, startX + width, startY + height)
      oRectangle.AddLine(startX + width, startY + height, startX + width, startY)
      oRectangle.AddLine(startX + width, startY, startX, startY)

      Return oRectangle
    End Function

    Protected Shared Overloads Function DrawRectangleRegen(ByVal fillType As Controls.RenderControl.Primes.PrimeFill, ByVal sourceRectangle As Rectangle) As Controls.RenderControl.Primes.DrawRegion
      Return DrawRectangleRegen(fillType, sourceRectangle.StartX, sourceRectangle.StartY, sourceRectangle.Width, sourceRectangle.Height)
    End Function

#End Region

  End Class

#End Region

#Region "Rectangle Helper Class"

  Private Class Rectangle

#Region "Member Variables"

    Public StartX As Single
    Public StartY As Single
    Public Width As Single
    Public Height As Single

#End Region

#Region "Constructor(s), Finalizer, and Dispose"

    Public Sub New()

    End Sub

    Public Sub New(ByVal startX As Single, ByVal startY As Single, ByVal width As Single, ByVal height As Single)
      Me.StartX = startX
      Me.StartY = startY
      Me.Width = width
      Me.Height = height
    End Sub

#End Region

#Region "Public Shared Methods"

    ''' <summary>Returns a System.Collections.ICollection with the segments.</summary>
    Public Shared Function GetSegments(ByVal startX As Single, ByVal startY As Single, ByVal width As Single, ByVal height As Single) As System.Collections.ICollection
      ' The SegmentList is initialized with a size to avoid resizing, but it will still resize if the count exceeds 4.
      Dim oSegs As New SegmentList(4)
      ' Same edge order as DrawRectangleRegen: left, top, right, bottom.
      oSegs.AddLineSegment(startX, startY, startX, startY + height)
      oSegs.AddLineSegment(startX, startY + height, startX + width, startY + height)
      oSegs.AddLineSegment(startX + width, startY + height, startX + width, startY)
      oSegs.AddLineSegment(startX + width, startY, startX, startY)
      Return oSegs
    End Function

#End Region

  End Class

#End Region

#Region "Offsets Helper Class"

  Private Class Offsets

#Region " Member Variables "

    Public Name As String
    ''' <summary>
    ''' Single.MinValue means the offset was not supplied. Valid rejects any side still at that
    ''' value.
    ''' </summary>
    Public RightSide As Single = Single.MinValue
    Public LeftSide As Single = Single.MinValue
    Public Top As Single = Single.MinValue
    Public Bottom As Single = Single.MinValue

#End Region

#Region " Properties "

    Public ReadOnly Property TotalVertical() As Single
      Get
        Return Top + Bottom
      End Get
    End Property

    Public ReadOnly Property TotalHorizontal() As Single
      Get
        Return RightSide + LeftSide
      End Get
    End Property

    Public ReadOnly Property Valid() As Boolean
      Get
        If Me.RightSide <= Single.MinValue _
            OrElse Me.LeftSide <= Single.MinValue _
            OrElse Me.Top <= Single.MinValue _
            OrElse Me.Bottom <= Single.MinValue Then
          Return False
        End If
        Return True
      End Get
    End Property

#End Region

  End Class

#End Region

End Class
