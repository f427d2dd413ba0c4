' Builds a closed outline from StartX, StartY, Width, Radius, FaceDimension and Facing, appending
' ordered components to oComponents: a left side line going up, a Head profile running left to
' right, a right side line going down, and a Sill profile running right to left. Each profile is
' either a straight line or a chain of arcs of radius Radius whose centres are spaced exactly 2R
' apart, so neighbouring arcs touch. The chains come either from tangent-circle geometry worked
' out here or from the shared curve-list helper. Some variants shift every piece up by the height
' of sill arcs, either after building or by pre-shifting the centres. Components are only
' appended, never cleared, so each method expects an empty list if it is to hold just this
' outline.
Partial Public MustInherit Class AAdvacnedDrawingParametric
  Inherits ASerializableADP

#Region " Private Functions "


  ''' <summary>
  ''' Generates a Inverted Ogee Out - Inverted Ogee In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_InvOgeeOutInvOgeeIn() As Boolean
    ' Becomes True once every component has been appended; nothing in this method can leave it
    ' False, so the result does not reflect bad dimensions.
    Dim bRet As Boolean = False
    '1-OK
    '-------------
    '-------------
    'SR:
    '---
    'Left Start Point.
    'Lengths of tangent lines L1, L2 -> L1=L2
    Dim dT1 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    ' Distance between two arc centres that are 2R apart horizontally offset by W/2, by
    ' Pythagoras: 2R·cos(asin((W/2)/2R)) = sqrt((2R)² − (W/2)²); e.g. W=4, R=2 gives 4·cos(π/6) ≈
    ' 3.464. If W/2 exceeds 2R, Math.Asin returns NaN and every point built from it becomes NaN
    ' instead of throwing.
    Dim dT2 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    'H1=R
    Dim oP2 As New PointD(Me.StartX, (Me.StartY + Me.FaceDimension - Me.Radius))
    ' The middle centre sits at mid-width and dT1 above oP2, which puts it exactly 2R from both
    ' oP2 and oP3, so the three circles of radius R touch in turn.
    Dim oP8 As New PointD((Me.StartX + Me.Width / 2), (oP2.Y + dT1))
    ' oP2 is R below the head line at StartY+FaceDimension, and oP3 mirrors it at the right edge,
    ' so their arcs can end on the tops of the side lines.
    Dim oP3 As New PointD((Me.StartX + Me.Width), (Me.StartY + Me.FaceDimension - Me.Radius))
    Dim vL1 As New VectorComponent()
    ' dA31 is the bearing from oP2 toward oP8, which is where the two circles touch. Adding π
    ' gives dA81, the opposite bearing from oP8 back toward oP2, so both arcs end at the same
    ' point.
    vL1.GenerateFromStartPointEndPoint(oP2, oP8)
    Dim dA31 As Double = vL1.AbsoluteDirection
    vL1.Direction += Math.PI
    Dim dA81 As Double = vL1.AbsoluteDirection
    'Right Start Point
    'H1=R
    Dim vL2 As New VectorComponent()
    ' Same pairing for the right circle: dA32 points from oP3 to the contact point and dA82 points
    ' from oP8 back to it.
    vL2.GenerateFromStartPointEndPoint(oP3, oP8)
    Dim dA32 As Double = vL2.AbsoluteDirection
    vL2.Direction += Math.PI
    Dim dA82 As Double = vL2.AbsoluteDirection

    'Constructing the second part of the CE
    '3-OK
    '-------------
    'Lengths of tangent lines L1, L2 -> L1=L2
    Dim dT3 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    ' Sill copy of the same distance calculation; the sill centres are mirrored below StartY
    ' instead of below the head line.
    Dim dT4 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    'H1=R
    Dim oP7 As New PointD(Me.StartX, (Me.StartY - Me.Radius))
    ' oP7 and oP9 sit R below StartY and oP6 sits dT3 above them at mid-width, again 2R from each.
    Dim oP6 As New PointD((Me.StartX + Me.Width / 2), (oP7.Y + dT3))
    Dim oP9 As New PointD((Me.StartX + Me.Width), (Me.StartY - Me.Radius))

    Dim vL3 As New VectorComponent()
    ' dA33/dA83 and dA34/dA84 are the contact bearings for the sill circles, built the same way as
    ' the head bearings.
    vL3.GenerateFromStartPointEndPoint(oP7, oP6)
    Dim dA33 As Double = vL3.AbsoluteDirection
    vL3.Direction += Math.PI
    Dim dA83 As Double = vL3.AbsoluteDirection
    Dim vL4 As New VectorComponent()
    vL4.GenerateFromStartPointEndPoint(oP9, oP6)
    Dim dA34 As Double = vL4.AbsoluteDirection
    vL4.Direction += Math.PI
    Dim dA84 As Double = vL4.AbsoluteDirection
    'SR:
    '---
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), PKLibrary.ComponentLocations.leftSide))

    ' 1.5707963267948966 is π/2, the bearing straight up from oP2 under the standard angle
    ' convention, where oP2.Y+R equals StartY+FaceDimension, the top of the left side line. From
    ' there the arc runs to the contact point at dA31.
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP2, 1.5707963267948966, dA31, PKLibrary.ComponentLocations.Head))
    ' The middle arc spans from the left contact point to the right contact point, which closes
    ' the three-arc head profile.
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP8, dA81, dA82, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP3, dA32, 1.5707963267948966, PKLibrary.ComponentLocations.Head))

    ' The right side line runs downward, so the loop continues clockwise into the sill, which is
    ' added from right to left.
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY), PKLibrary.ComponentLocations.rightSide))


    '2.5-Sill Rail Right Side
    '--------
    'Constructing the second part of the CE
    '3-OK
    '-------------

    'Sill Rail components
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP9, 1.5707963267948966, dA34, PKLibrary.ComponentLocations.Sill))
    ' The sill arcs are added right to left (oP9, oP6, oP7) so each starts where the previous
    ' piece ended, with π/2 ends meeting the bottoms of the side lines at StartY.
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP6, dA84, dA83, PKLibrary.ComponentLocations.Sill))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP7, dA33, 1.5707963267948966, PKLibrary.ComponentLocations.Sill))

    Dim dYFix As Double = 0.0
    ' Adds up the absolute box heights of the last two components appended, the oP7 and oP6 sill
    ' arcs. Math.Abs guards against a box reporting a negative height.
    dYFix += System.Math.Abs(DirectCast(oComponents(Me.Components.Count - 1), RadiusComponent).GetRadiusBox().Height)
    dYFix += System.Math.Abs(DirectCast(oComponents(Me.Components.Count - 2), RadiusComponent).GetRadiusBox().Height)

    ' Translate is given the pair (0,0)→(0,dYFix), an offset of dYFix in Y, so lines and arcs move
    ' together and the outline stays connected.
    For Each oComp As IComponent In oComponents
      oComp.Translate(New PointD(0.0, 0.0), New PointD(0.0, dYFix))
    Next
    'Done, Generate Line Components
    'Calculate tangent line's lenghts for the rail
    bRet = True
    Return bRet
  End Function

  ''' <summary>
  ''' Generates a Inverted Ogee Out - Rectilinear In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_InvOgeeOutRectIn() As Boolean
    ' Only True is ever returned.
    Dim bRet As Boolean = False

    '1-OK
    '-------------

    '-------------
    'SR:
    '---
    'Left Start Point.
    'Lengths of tangent lines L1, L2 -> L1=L2
    Dim dT1 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    Dim dT2 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    'H1=R
    Dim oP2 As New PointD(Me.StartX, (Me.StartY + Me.FaceDimension - Me.Radius))
    ' Head geometry is identical to the inverted-ogee head in GC_InvOgeeOutInvOgeeIn; see the
    ' distance derivation there.
    Dim oP8 As New PointD((Me.StartX + Me.Width / 2), (oP2.Y + dT1))
    Dim oP3 As New PointD((Me.StartX + Me.Width), (Me.StartY + Me.FaceDimension - Me.Radius))
    Dim vL1 As New VectorComponent()
    vL1.GenerateFromStartPointEndPoint(oP2, oP8)
    Dim dA31 As Double = vL1.AbsoluteDirection
    vL1.Direction += Math.PI
    Dim dA81 As Double = vL1.AbsoluteDirection
    'Right Start Point
    'H1=R
    Dim vL2 As New VectorComponent()
    vL2.GenerateFromStartPointEndPoint(oP3, oP8)
    Dim dA32 As Double = vL2.AbsoluteDirection
    vL2.Direction += Math.PI
    Dim dA82 As Double = vL2.AbsoluteDirection

    'Constructing the second part of the CE
    '3-OK
    '-------------

    'SR:
    '---
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), PKLibrary.ComponentLocations.leftSide))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP2, 1.5707963267948966, dA31, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP8, dA81, dA82, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP3, dA32, 1.5707963267948966, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY), PKLibrary.ComponentLocations.rightSide))
    ' The sill is one straight line from bottom right back to bottom left, closing the loop with
    ' no vertical shift.
    Me.oComponents.Add(New LineComponent(New PointD((Me.StartX + Me.Width), (Me.StartY)), New PointD(Me.StartX, (Me.StartY)), PKLibrary.ComponentLocations.Sill))

    'Done, Generate Line Components
    'Calculate tangent line's lenghts for the rail
    bRet = True
    Return bRet
  End Function


  ''' <summary>
  ''' Generates a Rectilinear Out - Inverted Ogee In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_RectOutInvOgeeIn() As Boolean
    ' Only True is ever returned.
    Dim bRet As Boolean = False

    '3-OK
    '-------------
    'Lengths of tangent lines L1, L2 -> L1=L2
    Dim dT3 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    ' Same 2R centre-spacing distance, used only for the sill arcs here.
    Dim dT4 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    'H1=R
    Dim oP7 As New PointD(Me.StartX, (Me.StartY - Me.Radius))
    ' oP6 lies dT3 above oP7/oP9, keeping all three sill centres 2R apart.
    Dim oP6 As New PointD((Me.StartX + Me.Width / 2), (oP7.Y + dT3))
    Dim oP9 As New PointD((Me.StartX + Me.Width), (Me.StartY - Me.Radius))

    Dim vL3 As New VectorComponent()
    ' dA33/dA83 and dA34/dA84 are the opposite bearings to the shared contact points between
    ' neighbouring sill circles.
    vL3.GenerateFromStartPointEndPoint(oP7, oP6)
    Dim dA33 As Double = vL3.AbsoluteDirection
    vL3.Direction += Math.PI
    Dim dA83 As Double = vL3.AbsoluteDirection
    Dim vL4 As New VectorComponent()
    vL4.GenerateFromStartPointEndPoint(oP9, oP6)
    Dim dA34 As Double = vL4.AbsoluteDirection
    vL4.Direction += Math.PI
    Dim dA84 As Double = vL4.AbsoluteDirection

    Dim dSillFix As Double = 0
    ' These two arcs are built only to measure box heights before anything is placed; they are not
    ' added to the list.
    Dim rc As RadiusComponent = New RadiusComponent(Me.Radius, oP9, 1.5707963267948966, dA34, PKLibrary.ComponentLocations.Sill)
    Dim rc1 As RadiusComponent = New RadiusComponent(Me.Radius, oP6, dA84, dA83, PKLibrary.ComponentLocations.Sill)
    ' The shift is the summed absolute box heights of the oP9 and oP6 arcs, taken from the
    ' unshifted geometry.
    dSillFix += System.Math.Abs(rc.GetRadiusBox().Height)
    dSillFix += System.Math.Abs(rc1.GetRadiusBox().Height)

    ' The centres are moved before the real arcs are built, so no Translate pass is needed
    ' afterwards, unlike GC_InvOgeeOutInvOgeeIn.
    oP7.Y += dSillFix
    oP6.Y += dSillFix
    oP9.Y += dSillFix

    ' Every line gets the same +dSillFix, so the side lines still meet the shifted sill arcs at
    ' StartY+dSillFix.
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + dSillFix), New PointD(Me.StartX, Me.StartY + Me.FaceDimension + dSillFix), PKLibrary.ComponentLocations.leftSide))
    ' The head is a single straight line across the top at StartY+FaceDimension+dSillFix.
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + Me.FaceDimension + dSillFix), New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + dSillFix), PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + dSillFix), New PointD(Me.StartX + Me.Width, Me.StartY + dSillFix), PKLibrary.ComponentLocations.rightSide))

    ' The arcs are added right to left, matching the direction of the right side line, which ends
    ' at the π/2 end of the oP9 arc.
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP9, 1.5707963267948966, dA34, PKLibrary.ComponentLocations.Sill))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP6, dA84, dA83, PKLibrary.ComponentLocations.Sill))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP7, dA33, 1.5707963267948966, PKLibrary.ComponentLocations.Sill))
    'Done, Generate Line Components
    'Calculate tangent line's lenghts for the rail
    bRet = True
    Return bRet
  End Function


  ''' <summary>
  ''' Generates a Ogee Out - Inverted Ogee In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_OgeeOutInvOgeeIn() As Boolean
    ' Only True is ever returned.
    Dim bRet As Boolean = False
    '2-OK
    '-------------
    'Lengths of tangent lines L1, L2 -> L1=L2
    Dim dT1 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    ' Distance between centres 2R apart with a W/2 horizontal gap, as in GC_InvOgeeOutInvOgeeIn.
    Dim dT2 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    'H1=2R
    Dim oP3 As New PointD(Me.StartX, (Me.StartY + Me.FaceDimension + Me.Radius))
    ' Unlike the inverted head, the outer centres sit R above the head line and the middle centre
    ' hangs dT1 below them.
    Dim oP2 As New PointD((Me.StartX + Me.Width / 2), (oP3.Y - dT1))
    Dim oP4 As New PointD((Me.StartX + Me.Width), (Me.StartY + Me.FaceDimension + Me.Radius))
    Dim vL1 As New VectorComponent()
    vL1.GenerateFromStartPointEndPoint(oP3, oP2)
    Dim dA31 As Double = vL1.AbsoluteDirection
    vL1.Direction += Math.PI
    Dim dA21 As Double = vL1.AbsoluteDirection
    ' dA32/dA22 pair the right head circle with the middle one through their contact point.
    Dim vL2 As New VectorComponent()
    vL2.GenerateFromStartPointEndPoint(oP4, oP2)
    Dim dA32 As Double = vL2.AbsoluteDirection
    vL2.Direction += Math.PI
    Dim dA22 As Double = vL2.AbsoluteDirection

    '3-OK
    '-------------
    'Lengths of tangent lines L1, L2 -> L1=L2
    Dim dT3 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    ' Sill geometry is the same as the inverted-ogee sill: centres R below StartY with the middle
    ' one dT3 above.
    Dim dT4 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    'H1=R
    Dim oP6 As New PointD(Me.StartX, (Me.StartY - Me.Radius))
    Dim oP5 As New PointD((Me.StartX + Me.Width / 2), (oP6.Y + dT3))
    Dim oP7 As New PointD((Me.StartX + Me.Width), (Me.StartY - Me.Radius))

    Dim vL3 As New VectorComponent()
    vL3.GenerateFromStartPointEndPoint(oP6, oP5)
    Dim dA33 As Double = vL3.AbsoluteDirection
    vL3.Direction += Math.PI
    Dim dA53 As Double = vL3.AbsoluteDirection
    Dim vL4 As New VectorComponent()
    vL4.GenerateFromStartPointEndPoint(oP7, oP5)
    Dim dA34 As Double = vL4.AbsoluteDirection
    vL4.Direction += Math.PI
    Dim dA54 As Double = vL4.AbsoluteDirection

    ' Pre-measures the oP7 and oP5 sill arcs in the same way as GC_RectOutInvOgeeIn.
    Dim dSillFix As Double = 0
    Dim rc As RadiusComponent = New RadiusComponent(Me.Radius, oP7, 1.5707963267948966, dA34, PKLibrary.ComponentLocations.Sill)
    Dim rc1 As RadiusComponent = New RadiusComponent(Me.Radius, oP5, dA54, dA53, PKLibrary.ComponentLocations.Sill)
    dSillFix += System.Math.Abs(rc.GetRadiusBox().Height)
    dSillFix += System.Math.Abs(rc1.GetRadiusBox().Height)

    ' All six centres, head and sill, move by the same amount so the head arcs still meet the
    ' shifted side lines.
    oP6.Y += dSillFix
    oP5.Y += dSillFix
    oP7.Y += dSillFix
    oP3.Y += dSillFix
    oP2.Y += dSillFix
    oP4.Y += dSillFix

    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + dSillFix), New PointD(Me.StartX, Me.StartY + Me.FaceDimension + dSillFix), PKLibrary.ComponentLocations.leftSide))
    ' 4.71238898038469 is 3π/2, straight down from oP3, where oP3.Y−R is
    ' StartY+FaceDimension+dSillFix, the top of the left side line.
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP3, 4.71238898038469, dA31, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP2, dA21, dA22, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP4, dA32, 4.71238898038469, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + dSillFix), New PointD(Me.StartX + Me.Width, Me.StartY + dSillFix), PKLibrary.ComponentLocations.rightSide))

    ' The sill arcs start and end at π/2, the top of the oP7/oP6 circles, which after the shift
    ' sits at StartY+dSillFix.
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP7, 1.5707963267948966, dA34, PKLibrary.ComponentLocations.Sill))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP5, dA54, dA53, PKLibrary.ComponentLocations.Sill))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP6, dA33, 1.5707963267948966, PKLibrary.ComponentLocations.Sill))
    'Done, Generate Line Components
    'Calculate tangent line's lenghts for the rail
    bRet = True
    Return bRet
  End Function


  ''' <summary>
  ''' Generates a Inverted Ogee Out - Ogee In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_InvOgeeOutOgeeIn() As Boolean
    ' Only True is ever returned.
    Dim bRet As Boolean = False
    '1-OK
    '-------------

    '-------------
    'SR:
    '---
    'Left Start Point.
    'Lengths of tangent lines L1, L2 -> L1=L2
    Dim dT1 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    Dim dT2 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    'H1=R
    Dim oP2 As New PointD(Me.StartX, (Me.StartY + Me.FaceDimension - Me.Radius))
    Dim oP8 As New PointD((Me.StartX + Me.Width / 2), (oP2.Y + dT1))
    Dim oP3 As New PointD((Me.StartX + Me.Width), (Me.StartY + Me.FaceDimension - Me.Radius))

    Dim vL1 As New VectorComponent()
    vL1.GenerateFromStartPointEndPoint(oP2, oP8)
    Dim dA31 As Double = vL1.AbsoluteDirection
    vL1.Direction += Math.PI
    Dim dA81 As Double = vL1.AbsoluteDirection
    'Right Start Point
    'H1=R
    Dim vL2 As New VectorComponent()
    vL2.GenerateFromStartPointEndPoint(oP3, oP8)
    Dim dA32 As Double = vL2.AbsoluteDirection
    vL2.Direction += Math.PI
    Dim dA82 As Double = vL2.AbsoluteDirection

    'Constructing the second part of the CE
    '3-OK
    '-------------
    'Lengths of tangent lines L1, L2 -> L1=L2
    Dim dT3 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    Dim dT4 As Double = System.Math.Cos(System.Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
    'H1=R
    Dim oP6 As New PointD(Me.StartX, (Me.StartY + Me.Radius))
    ' The sill is mirrored: outer centres sit R above StartY and the middle centre sits dT3 below
    ' them, giving an upright ogee on the sill.
    Dim oP5 As New PointD((Me.StartX + Me.Width / 2), (oP6.Y - dT3))
    Dim oP7 As New PointD((Me.StartX + Me.Width), (Me.StartY + Me.Radius))
    Dim vL3 As New VectorComponent()
    vL3.GenerateFromStartPointEndPoint(oP6, oP5)
    Dim dA33 As Double = vL3.AbsoluteDirection
    vL3.Direction += Math.PI
    Dim dA53 As Double = vL3.AbsoluteDirection
    Dim vL4 As New VectorComponent()
    vL4.GenerateFromStartPointEndPoint(oP7, oP5)
    Dim dA34 As Double = vL4.AbsoluteDirection
    vL4.Direction += Math.PI
    Dim dA54 As Double = vL4.AbsoluteDirection
    'SR:
    '---
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), PKLibrary.ComponentLocations.leftSide))

    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP2, 1.5707963267948966, dA31, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP8, dA81, dA82, PKLibrary.ComponentLocations.Head))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP3, dA32, 1.5707963267948966, PKLibrary.ComponentLocations.Head))

    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY), PKLibrary.ComponentLocations.rightSide))

    ' The 3π/2 ends lie R below oP7 and oP6, which is StartY, so the sill meets the side lines
    ' without any vertical shift.
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP7, 4.71238898038469, dA34, PKLibrary.ComponentLocations.Sill))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP5, dA54, dA53, PKLibrary.ComponentLocations.Sill))
    Me.oComponents.Add(New RadiusComponent(Me.Radius, oP6, dA33, 4.71238898038469, PKLibrary.ComponentLocations.Sill))


    'Done, Generate Line Components

    'Calculate tangent line's lenghts for the rail
    bRet = True
    Return bRet
  End Function
  ''' <summary>
  ''' Generates a Half Ogee Out - Half Ogee In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_HalfOgeeOutHalfOgeeIn() As Boolean
    ' Stays False for any Facing other than leftFacing or rightFacing, in which case nothing is
    ' appended.
    Dim bRet As Boolean = False
    ' Each facing builds a two-arc half profile whose high side is on the opposite edge from the
    ' other facing.
    Select Case Me.Facing
      Case FacingTypes.leftFacing
        '1-OK
        '-------------
        'Lengths of tangent lines L1, L2 -> L1=L2
        Dim dT2 As Double = System.Math.Cos(System.Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius)
        'H1=2R
        Dim oP3 As New PointD(Me.StartX, (Me.StartY + Me.FaceDimension + Me.Radius))
        ' The half profiles use the full Width as the horizontal gap between centres 2R apart:
        ' sqrt((2R)² − W²), e.g. W=2, R=2 gives ≈ 3.464. W above 2R makes Asin return NaN.
        Dim oP2 As New PointD((Me.StartX + Me.Width), (oP3.Y - dT2))
        Dim vL2 As New VectorComponent()
        vL2.GenerateFromStartPointEndPoint(oP3, oP2)
        Dim dA32 As Double = vL2.AbsoluteDirection
        vL2.Direction += Math.PI
        Dim dA22 As Double = vL2.AbsoluteDirection

        '2-OK
        '-------------
        'Lengths of tangent lines L1, L2 -> L1=L2
        Dim dT1 As Double = System.Math.Cos(System.Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius)
        'H1=R
        Dim oP1 As New PointD(Me.StartX, (Me.StartY + Me.Radius))
        ' oP1 is R above StartY at the left edge and oP5 is dT1 lower at the right edge, so the
        ' sill arcs run down toward the right.
        Dim oP5 As New PointD((Me.StartX + Me.Width), (oP1.Y - dT1))
        Dim vL1 As New VectorComponent()
        vL1.GenerateFromStartPointEndPoint(oP1, oP5)
        Dim dA31 As Double = vL1.AbsoluteDirection
        vL1.Direction += Math.PI
        Dim dA61 As Double = vL1.AbsoluteDirection

        ' The left side spans exactly FaceDimension; the right side's height instead comes from
        ' where the arcs end.
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), PKLibrary.ComponentLocations.leftSide))


        ' The head runs from 3π/2 below oP3, at StartY+FaceDimension, to the contact point, then
        ' around oP2 up to its π/2 top at the right edge.
        Me.oComponents.Add(New RadiusComponent(Me.Radius, oP3, 4.71238898038469, dA32, PKLibrary.ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Me.Radius, oP2, dA22, 1.5707963267948966, PKLibrary.ComponentLocations.Head))
        ' Temporary copies of the oP2 head arc and the oP5 sill arc are built only to read their
        ' end and start points, so the right side line joins exactly where the head stops and the
        ' sill begins.
        Me.oComponents.Add(New LineComponent(New RadiusComponent(Me.Radius, oP2, dA22, 1.5707963267948966, PKLibrary.ComponentLocations.Head).EndPoint, New RadiusComponent(Me.Radius, oP5, 1.5707963267948966, dA61, PKLibrary.ComponentLocations.Sill).StartPoint, PKLibrary.ComponentLocations.rightSide))


        ' The sill goes from the π/2 top of oP5 to the contact point, then around oP1 to 3π/2,
        ' which is (StartX, StartY), the start of the left side line.
        Me.oComponents.Add(New RadiusComponent(Me.Radius, oP5, 1.5707963267948966, dA61, PKLibrary.ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Me.Radius, oP1, dA31, 4.71238898038469, PKLibrary.ComponentLocations.Sill))

        'Done, Generate Line Components


        bRet = True
      ' Mirror of leftFacing: the tall centre oP3 and the lower centre oP2 swap edges, and so do
      ' oP1 and oP5.
      Case FacingTypes.rightFacing
        '1-OK
        '-------------
        'Lengths of tangent lines L1, L2 -> L1=L2
        Dim dT2 As Double = System.Math.Cos(System.Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius)
        'H1=2R
        Dim oP3 As New PointD((Me.StartX + Me.Width), (Me.StartY + Me.FaceDimension + Me.Radius))
        ' oP2 sits at the left edge, dT2 below oP3.
        Dim oP2 As New PointD((Me.StartX), (oP3.Y - dT2))
        Dim vL2 As New VectorComponent()
        vL2.GenerateFromStartPointEndPoint(oP3, oP2)
        Dim dA32 As Double = vL2.AbsoluteDirection
        vL2.Direction += Math.PI
        Dim dA22 As Double = vL2.AbsoluteDirection

        '2-OK
        '-------------
        'Lengths of tangent lines L1, L2 -> L1=L2
        Dim dT1 As Double = System.Math.Cos(System.Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius)
        'H1=R
        Dim oP1 As New PointD((Me.StartX + Me.Width), (Me.StartY + Me.Radius))
        Dim oP5 As New PointD((Me.StartX), (oP1.Y - dT1))
        Dim vL1 As New VectorComponent()
        vL1.GenerateFromStartPointEndPoint(oP1, oP5)
        Dim dA31 As Double = vL1.AbsoluteDirection
        vL1.Direction += Math.PI
        Dim dA61 As Double = vL1.AbsoluteDirection


        ' Here the left side is the one derived from arc endpoints: from the π/2 end of the oP5
        ' sill arc up to the π/2 start of the oP2 head arc.
        Me.oComponents.Add(New LineComponent(New RadiusComponent(Me.Radius, oP5, dA61, 1.5707963267948966, PKLibrary.ComponentLocations.Sill).EndPoint, New RadiusComponent(Me.Radius, oP2, 1.5707963267948966, dA22, PKLibrary.ComponentLocations.Head).StartPoint, PKLibrary.ComponentLocations.leftSide))

        Me.oComponents.Add(New RadiusComponent(Me.Radius, oP2, 1.5707963267948966, dA22, PKLibrary.ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Me.Radius, oP3, dA32, 4.71238898038469, PKLibrary.ComponentLocations.Head))
        ' The right side spans exactly FaceDimension, from the 3π/2 end of the oP3 arc down to the
        ' 3π/2 start of the oP1 sill arc.
        Me.oComponents.Add(New LineComponent(New PointD((Me.StartX + Me.Width), (Me.StartY + Me.FaceDimension)), New PointD((Me.StartX + Me.Width), (Me.StartY)), PKLibrary.ComponentLocations.rightSide))

        Me.oComponents.Add(New RadiusComponent(Me.Radius, oP1, 4.71238898038469, dA31, PKLibrary.ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Me.Radius, oP5, dA61, 1.5707963267948966, PKLibrary.ComponentLocations.Sill))
        'Done, Generate Line Components


        bRet = True
      ' Unhandled facing values fall through with bRet still False.
      Case Else
    End Select

    ' Returns True only if one of the two facing branches ran.
    Return bRet
  End Function

  ''' <summary>
  ''' Generates a French Ogee Out - French Ogee In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_FrenchOgeeOutFrenchOgeeIn() As Boolean
    ' Only True is ever returned.
    Dim bRet As Boolean = False
    ' Passed straight to the curve-list helper; it stays True for rightFacing and for any facing
    ' other than leftFacing.
    Dim bGOut As Boolean = True
    ' The integer handed to the helper for both curve lists; how it shapes the curves is up to
    ' that helper.
    Dim offset As Integer = 2

    ' leftFacing clears the flag and rightFacing sets it, so the two facings pass opposite values
    ' to the helper.
    Select Case Me.Facing
      Case FacingTypes.leftFacing
        bGOut = False
      Case FacingTypes.rightFacing
        bGOut = True
      Case Else
    End Select
    ' The head curves are generated along the top edge line at StartY+FaceDimension.
    Dim oTop() As RadiusComponent = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(Me.StartX, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension)), offset, 0.0, bGOut)
    ' The sill curves are generated along the bottom edge line at StartY, from left to right.
    Dim oBottom() As RadiusComponent = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX + Me.Width, Me.StartY)), offset, 0.0, bGOut)

    ' Reversed so the array goes right to left, matching the direction the loop follows along the
    ' sill.
    Array.Reverse(oBottom)

    For Each oComp As IComponent In oBottom
      ' The shift is oBottom(1)'s box height (Top − Bottom). It does not change as the components
      ' are translated, so it is the same on every pass. The array needs at least two curves or
      ' this index fails.
      oComp.Translate(oComp.StartPoint, New PointD(oComp.StartPoint.X, oComp.StartPoint.Y + (oBottom(1).GetRadiusBox.Top - oBottom(1).GetRadiusBox.Bottom)))
    Next

    For Each oComp As IComponent In oTop
      oComp.Translate(oComp.StartPoint, New PointD(oComp.StartPoint.X, oComp.StartPoint.Y + (oBottom(1).GetRadiusBox.Top - oBottom(1).GetRadiusBox.Bottom)))
    Next
    ' After the reversal, the last sill element is the originally first, leftmost curve, so its
    ' StartPoint is where the left side line begins.
    Me.oComponents.Add(New LineComponent(oBottom(oBottom.Length - 1).StartPoint, oTop(0).StartPoint, PKLibrary.ComponentLocations.leftSide))
    For Each oCurve As RadiusComponent In oTop
      oCurve.ComponentLocation = PKLibrary.ComponentLocations.Head
      Me.oComponents.Add(oCurve)
    Next
    ' The right side line joins the end of the last head curve to the EndPoint of oBottom(0), the
    ' originally last sill curve.
    Me.oComponents.Add(New LineComponent(oTop(oTop.Length - 1).EndPoint, oBottom(0).EndPoint, PKLibrary.ComponentLocations.rightSide))
    For Each oCurve As RadiusComponent In oBottom
      oCurve.ComponentLocation = PKLibrary.ComponentLocations.Sill
      ' Sill is set on each curve before GenerateReverseLine is called on it, and it is the result
      ' of that call, not the curve itself, that is appended.
      Me.oComponents.Add(oCurve.GenerateReverseLine())
    Next
    bRet = True
    Return bRet
  End Function


  ''' <summary>
  ''' Generates a French Ogee Out - Rectilinear In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_FrenchOgeeOutRectIn() As Boolean
    Dim bRet As Boolean = False
    Dim bGOut As Boolean = True
    Dim offset As Integer = 2

    Select Case Me.Facing
      Case FacingTypes.leftFacing
        bGOut = False
      Case FacingTypes.rightFacing
        bGOut = True
      Case Else
    End Select

    ' Only the head is curved; the sides and sill stay on the unshifted rectangle.
    Dim oTop() As RadiusComponent = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(Me.StartX, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension)), offset, 0.0, bGOut)

    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), PKLibrary.ComponentLocations.leftSide))

    For Each oCurve As RadiusComponent In oTop
      oCurve.ComponentLocation = PKLibrary.ComponentLocations.Head
      Me.oComponents.Add(oCurve)
    Next
    Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY), PKLibrary.ComponentLocations.rightSide))
    ' Added through Components rather than oComponents, closing the loop from bottom right back to
    ' bottom left.
    Me.Components.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), New PointD(Me.StartX, Me.StartY), PKLibrary.ComponentLocations.Sill))

    bRet = True

    Return bRet
  End Function


  ''' <summary>
  ''' Generates a Rectilinear Out - French Ogee In Paths based on the Dimensions given [W, H, R, FD]
  ''' </summary>
  ''' <returns></returns>
  Private Function GC_RectOutFrenchOgeeIn() As Boolean
    Dim bRet As Boolean = False
    Dim bGOut As Boolean = True
    Dim offset As Integer = 2

    Select Case Me.Facing
      Case FacingTypes.leftFacing
        bGOut = False
      Case FacingTypes.rightFacing
        bGOut = True
      Case Else
    End Select


    ' Only the sill is curved; the head and sides are placed relative to the shifted sill curves.
    Dim oBottom() As RadiusComponent = SharedLibrary.DrawingHelpers.GenerateUniformTraversingCurveList(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX + Me.Width, Me.StartY)), offset, 0.0, bGOut)

    ' Reversed to run right to left, then shifted by oBottom(1)'s box height as in
    ' GC_FrenchOgeeOutFrenchOgeeIn; this needs at least two curves.
    Array.Reverse(oBottom)
    For Each oComp As IComponent In oBottom
      oComp.Translate(oComp.StartPoint, New PointD(oComp.StartPoint.X, oComp.StartPoint.Y + (oBottom(1).GetRadiusBox.Top - oBottom(1).GetRadiusBox.Bottom)))
    Next
    ' The left side rises FaceDimension from the start of the leftmost sill curve, so its bottom
    ' sits at the shifted baseline.
    Me.oComponents.Add(New LineComponent(oBottom(oBottom.Length - 1).StartPoint, New PointD(oBottom(oBottom.Length - 1).StartPoint.X, oBottom(oBottom.Length - 1).StartPoint.Y + Me.FaceDimension), PKLibrary.ComponentLocations.leftSide))
    ' The head runs straight across at the shifted baseline plus FaceDimension, from the left edge
    ' to above oBottom(0)'s EndPoint; it is added through Components.
    Me.Components.Add(New LineComponent(New PointD(oBottom(oBottom.Length - 1).StartPoint.X, oBottom(oBottom.Length - 1).StartPoint.Y + Me.FaceDimension), New PointD(oBottom(0).EndPoint.X, oBottom(0).EndPoint.Y + Me.FaceDimension), PKLibrary.ComponentLocations.Head))
    ' The right side drops back down to oBottom(0)'s EndPoint, where the first reversed sill curve
    ' is appended next.
    Me.oComponents.Add(New LineComponent(New PointD(oBottom(0).EndPoint.X, oBottom(0).EndPoint.Y + Me.FaceDimension), oBottom(0).EndPoint, PKLibrary.ComponentLocations.rightSide))
    For Each oCurve As RadiusComponent In oBottom
      oCurve.ComponentLocation = PKLibrary.ComponentLocations.Sill
      ' Each sill curve is tagged Sill and then replaced in the list by the result of
      ' GenerateReverseLine.
      Me.oComponents.Add(oCurve.GenerateReverseLine())
    Next
    bRet = True
    Return bRet
  End Function

#End Region
End Class
