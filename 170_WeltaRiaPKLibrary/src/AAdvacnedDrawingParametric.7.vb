' Builds closed outlines from straight LineComponent edges and RadiusComponent arcs and appends
' them to the shared oComponents collection. Each profile is one of four kinds: straight, an arc
' fitted through two corners, a partial arc placed by its centre and angles, or a three-arc
' S-curve. Each GC_ function reads StartX, StartY, Width, Radius and FaceDimension, and the
' partial-arc ones also read Facing. Every function adds its pieces in one order: LeftSide, then
' the Head piece or pieces, then RightSide, then the Sill piece or pieces, so each piece starts
' where the previous one ended. Some lines are built from the component added just before them,
' which makes the Add order part of the geometry. None of these functions clears oComponents; they
' only append to it.
Imports System.Drawing
Imports WeltaRia.Shapelibrary

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, System.ComponentModel.INotifyPropertyChanged

#Region "Member Variables"

#End Region

#Region "Members that implement AADP"

    ''' <summary>
    ''' Builds a flat sill at StartY and an arc over the head whose chord joins the two top corners
    ''' at StartY + FaceDimension, then returns True.
    ''' </summary>
    Private Function GC_InvArchOutRectIn() As Boolean

        Dim bResults As Boolean = False
        Dim oArc As New RadiusComponent(ComponentLocations.Head)

        ' The arc is fitted through both top corners with the given Radius, so its chord length is
        ' Width.
        oArc.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), Me.Radius)

        ' A sweep of exactly π means the chord is a full diameter, Width = 2 * Radius (for example
        ' Width 10 with Radius 5). In that case the end angle is set to 2π.
        If Math.Abs(oArc.SweepAngle) = Math.PI Then
            oArc.EndAngle = 2 * Math.PI
        End If

        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), ComponentLocations.LeftSide))
        Me.oComponents.Add(oArc)
        ' This line and the sill below take the last component in the list as their first
        ' argument, so each depends on the component added just before it. Reordering these Adds
        ' changes which piece each line is attached to.
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), New PointD(Me.StartX + Me.Width, Me.StartY), ComponentLocations.RightSide))
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), New PointD(Me.StartX, Me.StartY), ComponentLocations.Sill))
        bResults = True

        Return bResults

    End Function

    ''' <summary>
    ''' Builds a flat head at StartY + FaceDimension and an arc along the sill between the two
    ''' bottom corners, then lifts the whole outline by the height of the arc's radius box.
    ''' </summary>
    Private Function GC_RectOutInvArchIn() As Boolean

        Dim bResults As Boolean = False
        Dim oArc As New RadiusComponent(ComponentLocations.Sill)

        oArc.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX + Me.Width, Me.StartY), Me.Radius)

        ' An end angle within 0.0001 of zero is rewritten as 2π, the same direction one full turn
        ' on, before the arc is reversed.
        If Math.Abs(oArc.EndAngle - 0) < 0.0001 Then
            oArc.EndAngle = 2 * Math.PI
        End If

        ' The arc was computed from the left bottom corner to the right one. The reversed copy
        ' runs right to left, which matches the loop, where the sill comes after the right side
        ' has descended to (StartX + Width, StartY).
        oArc = oArc.GenerateReverseLine

        Dim rect As RectangleF = oArc.GetRadiusBox

        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), ComponentLocations.LeftSide))
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), ComponentLocations.Head))
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), New PointD(Me.StartX + Me.Width, Me.StartY), ComponentLocations.RightSide))
        Me.oComponents.Add(oArc)
        ' Every item in Components is moved by the same vertical offset, the absolute height of
        ' the arc's radius box. Both points have X = 0, so nothing moves sideways. For example,
        ' StartY 0 and a box height of -2.5 give a move from (0, 0) to (0, 2.5).
        For Each oComponent As IComponent In Me.Components
            oComponent.Translate(New PointD(0, Me.StartY), New PointD(0, Me.StartY + Math.Abs(oArc.GetRadiusBox.Height)))
        Next

        bResults = True

        Return bResults

    End Function

    ''' <summary>
    ''' Builds arcs in both the head and the sill, each of Radius over the full Width. The sill
    ''' arc's box height h raises the sides and the head so that everything starts h above StartY.
    ''' </summary>
    Private Function GC_ArchOutInvArchIn() As Boolean

        Dim bResults As Boolean = False
        Dim oOutArc As New RadiusComponent(ComponentLocations.Head)
        Dim oInArc As New RadiusComponent(ComponentLocations.Sill)

        oInArc.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX + Me.Width, Me.StartY), Me.Radius)
        ' The inner arc is reversed before its radius box is read. The box's absolute height then
        ' serves as the offset h for every point that follows.
        oInArc = oInArc.GenerateReverseLine()
        Dim oInArcBox As RectangleF = oInArc.GetRadiusBox
        ' The head arc's chord runs from the top right corner to the top left corner at StartY + h
        ' + FaceDimension. It is reversed when added so that it runs left to right after the left
        ' side.
        oOutArc.CalculateFromStartPointEndPointRadius(New PointD(Me.StartX + Me.Width, Me.StartY + Math.Abs(oInArcBox.Height) + Me.FaceDimension), New PointD(Me.StartX, Me.StartY + Math.Abs(oInArcBox.Height) + Me.FaceDimension), Me.Radius)
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + Math.Abs(oInArcBox.Height)), New PointD(Me.StartX, Me.StartY + Math.Abs(oInArcBox.Height) + Me.FaceDimension), ComponentLocations.LeftSide))
        Me.oComponents.Add(oOutArc.GenerateReverseLine())
        ' This line is built from the reversed head arc just added, so it must follow that Add.
        Me.oComponents.Add(New LineComponent(Me.oComponents(Me.oComponents.Count - 1), New PointD(Me.StartX + Me.Width, Me.StartY + Math.Abs(oInArcBox.Height)), ComponentLocations.RightSide))
        ' The sill arc was computed at StartY. Moving it up by h makes it meet the bottoms of both
        ' sides at StartY + h.
        oInArc.Translate(oInArc.StartPoint, New PointD(oInArc.StartPoint.X, oInArc.StartPoint.Y + Math.Abs(oInArcBox.Height)))
        Me.oComponents.Add(oInArc)
        bResults = True


        Return True


    End Function

    ''' <summary>
    ''' Builds two identical partial arcs, one in the sill and one in the head, set FaceDimension
    ''' apart. When Facing is neither Left nor Right, nothing is added and the function returns
    ''' False.
    ''' </summary>
    Private Function GC_QtrArchOutQtrArchIn() As Boolean

        Dim bResults As Boolean = False

        Select Case Me.Facing

            Case Is = FacingTypes.Left
                Dim oOutArc As New RadiusComponent(ComponentLocations.Sill)
                Dim oInArc As New RadiusComponent(ComponentLocations.Head)

                ' The centre sits Width * tan(acos(Width / Radius)) below StartY, which equals
                ' Radius * sin(acos(Width / Radius)); with Width 3 and Radius 5 that is 3 * 4/3 =
                ' 4 = 5 * 0.8. Taking a point at angle a as centre + Radius * (cos a, sin a), the
                ' end at π - acos lands on (StartX, StartY) and the start at π/2 lands on (StartX
                ' + Width, StartY + 1). Width must not exceed Radius, or Math.Acos returns NaN.
                oOutArc.CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY - (Math.Tan(Math.Acos(Me.Width / Me.Radius)) * Me.Width))
                oOutArc.Radius = Me.Radius
                oOutArc.StartAngle = Math.PI / 2
                oOutArc.EndAngle = Math.PI - Math.Acos(Me.Width / Me.Radius)

                ' The inner arc is a new component built from the outer one. Relabelling it Head
                ' and raising its centre by FaceDimension puts each of its ends exactly
                ' FaceDimension above the matching outer end.
                oInArc = New RadiusComponent(oOutArc)
                oInArc.ComponentLocation = ComponentLocations.Head
                oInArc.CenterPoint = New PointD(oInArc.CenterPoint.X, oInArc.CenterPoint.Y + Me.FaceDimension)

                ' For Left facing, the outer arc's end is its lower left end, so the left side
                ' rises from (StartX, StartY) to (StartX, StartY + FaceDimension). The head arc is
                ' reversed so that it runs from there to the right.
                Me.oComponents.Add(New LineComponent(oOutArc.EndPoint, oInArc.EndPoint, ComponentLocations.LeftSide))
                Me.oComponents.Add(oInArc.GenerateReverseLine())
                Me.oComponents.Add(New LineComponent(oInArc.StartPoint, oOutArc.StartPoint, ComponentLocations.RightSide))
                Me.oComponents.Add(oOutArc)

                bResults = True

            Case Is = FacingTypes.Right
                Dim oOutArc As New RadiusComponent(ComponentLocations.Sill)
                Dim oInArc As New RadiusComponent(ComponentLocations.Head)

                ' This mirrors the Left case with the centre above StartX and angles from
                ' acos(Width / Radius) to π/2. The start lands on (StartX + Width, StartY), and
                ' the end at π/2 is the higher left end, so the same Add order still closes the
                ' loop.
                oOutArc.CenterPoint = New PointD(Me.StartX, Me.StartY - (Math.Tan(Math.Acos(Me.Width / Me.Radius)) * Me.Width))
                oOutArc.Radius = Me.Radius
                oOutArc.StartAngle = 0 + Math.Acos(Me.Width / Me.Radius)
                oOutArc.EndAngle = Math.PI / 2

                oInArc = New RadiusComponent(oOutArc)
                oInArc.ComponentLocation = ComponentLocations.Head
                oInArc.CenterPoint = New PointD(oInArc.CenterPoint.X, oInArc.CenterPoint.Y + Me.FaceDimension)

                Me.oComponents.Add(New LineComponent(oOutArc.EndPoint, oInArc.EndPoint, ComponentLocations.LeftSide))
                Me.oComponents.Add(oInArc.GenerateReverseLine())
                Me.oComponents.Add(New LineComponent(oInArc.StartPoint, oOutArc.StartPoint, ComponentLocations.RightSide))
                Me.oComponents.Add(oOutArc)

                bResults = True

        End Select

        Return bResults

    End Function

    ''' <summary>
    ''' Builds the same partial arc as in the quarter-arch pair, lifted by FaceDimension, as the
    ''' head over a flat sill at StartY. Any other Facing returns False with nothing added.
    ''' </summary>
    Private Function GC_QtrArchOutRectIn() As Boolean

        Dim bResults As Boolean = False

        Select Case Me.Facing

            Case Is = FacingTypes.Left
                Dim oArc As New RadiusComponent(ComponentLocations.Head)
                oArc.CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY - (Math.Tan(Math.Acos(Me.Width / Me.Radius)) * Me.Width))
                oArc.Radius = Me.Radius
                oArc.StartAngle = Math.PI / 2
                oArc.EndAngle = Math.PI - Math.Acos(Me.Width / Me.Radius)

                ' Moving from StartPoint to a point FaceDimension higher raises the arc by
                ' FaceDimension. For Left facing, its lower left end then lands at (StartX, StartY
                ' + FaceDimension).
                oArc.Translate(oArc.StartPoint, New PointD(oArc.StartPoint.X, oArc.StartPoint.Y + Me.FaceDimension))

                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), oArc.EndPoint, ComponentLocations.LeftSide))
                Me.oComponents.Add(oArc.GenerateReverseLine())
                ' For Left facing, StartPoint is the arc's higher right end at angle π/2; the
                ' right side drops from it to the bottom right corner.
                Me.oComponents.Add(New LineComponent(oArc.StartPoint, New PointD(StartX + Me.Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(New PointD(StartX + Me.Width, StartY), New PointD(StartX, StartY), ComponentLocations.Sill))
                bResults = True

            Case Is = FacingTypes.Right
                Dim oArc As New RadiusComponent(ComponentLocations.Head)
                oArc.CenterPoint = New PointD(Me.StartX, Me.StartY - (Math.Tan(Math.Acos(Me.Width / Me.Radius)) * Me.Width))
                oArc.Radius = Me.Radius
                oArc.StartAngle = 0 + Math.Acos(Me.Width / Me.Radius)
                oArc.EndAngle = Math.PI / 2

                ' For Right facing, the end at π/2 is the higher left end. The left side therefore
                ' rises from StartY to that height, which is FaceDimension + 1 above StartY with
                ' Width 3 and Radius 5.
                oArc.Translate(oArc.StartPoint, New PointD(oArc.StartPoint.X, oArc.StartPoint.Y + Me.FaceDimension))

                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), oArc.EndPoint, ComponentLocations.LeftSide))
                Me.oComponents.Add(oArc.GenerateReverseLine())
                Me.oComponents.Add(New LineComponent(oArc.StartPoint, New PointD(Me.StartX + Me.Width, Me.StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(New PointD(StartX + Me.Width, StartY), New PointD(StartX, StartY), ComponentLocations.Sill))
                bResults = True

        End Select

        Return bResults

    End Function

    ''' <summary>
    ''' Builds a partial arc along the sill and a flat head set FaceDimension above the arc's higher
    ''' end. Any other Facing returns False with nothing added.
    ''' </summary>
    Private Function GC_RectOutQtrArchIn() As Boolean

        Dim bResults As Boolean = False

        Select Case Me.Facing

            Case Is = FacingTypes.Left
                Dim oArc As New RadiusComponent(ComponentLocations.Sill)
                oArc.CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY - (Math.Tan(Math.Acos(Me.Width / Me.Radius)) * Me.Width))
                oArc.Radius = Me.Radius
                oArc.StartAngle = Math.PI / 2
                oArc.EndAngle = Math.PI - Math.Acos(Me.Width / Me.Radius)

                ' For Left facing, the higher end is StartPoint at angle π/2, so StartPoint.Y +
                ' FaceDimension sets the head height. With Width 3, Radius 5 and StartY 0, that
                ' height is 1 + FaceDimension.
                Me.oComponents.Add(New LineComponent(oArc.EndPoint, New PointD(Me.StartX, oArc.StartPoint.Y + Me.FaceDimension), ComponentLocations.LeftSide))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, oArc.StartPoint.Y + Me.FaceDimension), New PointD(Me.StartX + Me.Width, oArc.StartPoint.Y + Me.FaceDimension), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, oArc.StartPoint.Y + Me.FaceDimension), oArc.StartPoint, ComponentLocations.RightSide))
                ' The arc is added unreversed. It runs from its start at the right end to its end
                ' at (StartX, StartY), where the left side began.
                Me.oComponents.Add(oArc)

                bResults = True

            Case Is = FacingTypes.Right
                Dim oArc As New RadiusComponent(ComponentLocations.Sill)
                oArc.CenterPoint = New PointD(Me.StartX, Me.StartY - (Math.Tan(Math.Acos(Me.Width / Me.Radius)) * Me.Width))
                oArc.Radius = Me.Radius
                oArc.StartAngle = 0 + Math.Acos(Me.Width / Me.Radius)
                oArc.EndAngle = Math.PI / 2

                ' For Right facing, the higher end is EndPoint at angle π/2 over StartX. Its Y
                ' therefore sets the head height, and the left side rises straight up from it.
                Me.oComponents.Add(New LineComponent(oArc.EndPoint, New PointD(Me.StartX, oArc.EndPoint.Y + Me.FaceDimension), ComponentLocations.LeftSide))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, oArc.EndPoint.Y + Me.FaceDimension), New PointD(Me.StartX + Me.Width, oArc.EndPoint.Y + Me.FaceDimension), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, oArc.EndPoint.Y + Me.FaceDimension), oArc.StartPoint, ComponentLocations.RightSide))
                ' The arc runs from the lower right corner at angle acos(Width / Radius) up to the
                ' left end, where the left side starts.
                Me.oComponents.Add(oArc)

                bResults = True

        End Select

        Return bResults

    End Function

    ''' <summary>
    ''' Builds two partial arcs FaceDimension apart whose centres sit Radius above them, so they
    ''' bend the opposite way to the quarter-arch arcs. Any other Facing returns False with nothing
    ''' added.
    ''' </summary>
    Private Function GC_InvQtrArchOutInvQtrArchIn() As Boolean

        Dim bResults As Boolean = False

        Select Case Me.Facing

            Case Is = FacingTypes.Left
                Dim oOutArc As New RadiusComponent(ComponentLocations.Sill)
                Dim oInArc As New RadiusComponent(ComponentLocations.Head)

                ' With the centre at (StartX + Width, StartY + Radius), the angle 3π/2 gives the
                ' lowest point (StartX + Width, StartY). The angle π + acos(Width / Radius) gives
                ' (StartX, StartY + Radius * (1 - sin(acos(Width / Radius)))), which is StartY + 1
                ' for Width 3 and Radius 5.
                oOutArc.CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY + Me.Radius)
                oOutArc.Radius = Me.Radius
                oOutArc.StartAngle = Math.PI + Math.Acos(Me.Width / Me.Radius)
                oOutArc.EndAngle = 3 * Math.PI / 2

                oInArc = New RadiusComponent(oOutArc)
                oInArc.ComponentLocation = ComponentLocations.Head
                oInArc.CenterPoint = New PointD(oInArc.CenterPoint.X, oInArc.CenterPoint.Y + Me.FaceDimension)

                ' Here the outer arc's start is its left end, so the left side joins the two start
                ' points. The head arc is added as is, running left to right, and the sill arc is
                ' reversed to come back.
                Me.oComponents.Add(New LineComponent(oOutArc.StartPoint, oInArc.StartPoint, ComponentLocations.LeftSide))
                Me.oComponents.Add(oInArc)
                Me.oComponents.Add(New LineComponent(oInArc.EndPoint, oOutArc.EndPoint, ComponentLocations.RightSide))
                Me.oComponents.Add(oOutArc.GenerateReverseLine())

                bResults = True

            Case Is = FacingTypes.Right
                Dim oOutArc As New RadiusComponent(ComponentLocations.Sill)
                Dim oInArc As New RadiusComponent(ComponentLocations.Head)

                ' This mirrors the Left case. The lowest point, at 3π/2, is (StartX, StartY), and
                ' the end at 2π - acos(Width / Radius) is on the right side, raised by Radius * (1
                ' - sin(acos(Width / Radius))).
                oOutArc.CenterPoint = New PointD(Me.StartX, Me.StartY + Me.Radius)
                oOutArc.Radius = Me.Radius
                oOutArc.StartAngle = 3 * Math.PI / 2
                oOutArc.EndAngle = (2 * Math.PI) - Math.Acos(Me.Width / Me.Radius)

                oInArc = New RadiusComponent(oOutArc)
                oInArc.ComponentLocation = ComponentLocations.Head
                oInArc.CenterPoint = New PointD(oInArc.CenterPoint.X, oInArc.CenterPoint.Y + Me.FaceDimension)

                Me.oComponents.Add(New LineComponent(oOutArc.StartPoint, oInArc.StartPoint, ComponentLocations.LeftSide))
                Me.oComponents.Add(oInArc)
                Me.oComponents.Add(New LineComponent(oInArc.EndPoint, oOutArc.EndPoint, ComponentLocations.RightSide))
                Me.oComponents.Add(oOutArc.GenerateReverseLine())

                bResults = True

        End Select

        Return bResults

    End Function

    ''' <summary>
    ''' Builds a head-only partial arc, bent the opposite way, over a flat sill at StartY. Its
    ''' lowest point sits exactly on top of one side at StartY + FaceDimension.
    ''' </summary>
    Private Function GC_InvQtrArchOutRectIn() As Boolean

        Dim bResults As Boolean = False

        Select Case Me.Facing

            Case Is = FacingTypes.Left
                Dim oArc As New RadiusComponent(ComponentLocations.Head)
                ' For Left facing, the centre is Radius above the top right corner, so the end at
                ' 3π/2 is that corner. The start, on the left, is higher by Radius * (1 -
                ' sin(acos(Width / Radius))).
                oArc.CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + Me.Radius)
                oArc.Radius = Me.Radius
                oArc.StartAngle = Math.PI + Math.Acos(Me.Width / Me.Radius)
                oArc.EndAngle = 3 * Math.PI / 2

                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), oArc.StartPoint, ComponentLocations.LeftSide))
                Me.oComponents.Add(oArc)
                Me.oComponents.Add(New LineComponent(oArc.EndPoint, New PointD(StartX + Me.Width, StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(New PointD(StartX + Me.Width, StartY), New PointD(StartX, StartY), ComponentLocations.Sill))

                bResults = True

            Case Is = FacingTypes.Right
                Dim oArc As New RadiusComponent(ComponentLocations.Head)
                ' For Right facing, the start at 3π/2 lands on the top left corner (StartX, StartY
                ' + FaceDimension), and the higher end is on the right.
                oArc.CenterPoint = New PointD(Me.StartX, Me.StartY + Me.FaceDimension + Me.Radius)
                oArc.Radius = Me.Radius
                oArc.StartAngle = 3 * Math.PI / 2
                oArc.EndAngle = (2 * Math.PI) - Math.Acos(Me.Width / Me.Radius)

                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), oArc.StartPoint, ComponentLocations.LeftSide))
                Me.oComponents.Add(oArc)
                Me.oComponents.Add(New LineComponent(oArc.EndPoint, New PointD(Me.StartX + Me.Width, Me.StartY), ComponentLocations.RightSide))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), New PointD(Me.StartX, Me.StartY), ComponentLocations.Sill))

                bResults = True

        End Select

        Return bResults

    End Function

    ''' <summary>
    ''' Builds a sill partial arc, bent the opposite way, with a flat head set FaceDimension above
    ''' the arc's higher end. Any other Facing returns False with nothing added.
    ''' </summary>
    Private Function GC_RectOutInvQtrArchIn() As Boolean

        Dim bResults As Boolean = False

        Select Case Me.Facing

            Case Is = FacingTypes.Left
                Dim oArc As New RadiusComponent(ComponentLocations.Sill)
                oArc.CenterPoint = New PointD(Me.StartX + Me.Width, Me.StartY + Me.Radius)
                oArc.Radius = Me.Radius
                oArc.StartAngle = Math.PI + Math.Acos(Me.Width / Me.Radius)
                oArc.EndAngle = 3 * Math.PI / 2

                ' For Left facing, StartPoint at π + acos(Width / Radius) is the higher left end,
                ' so it fixes the head height. EndPoint, at 3π/2, is the bottom right corner.
                Me.oComponents.Add(New LineComponent(oArc.StartPoint, New PointD(Me.StartX, oArc.StartPoint.Y + Me.FaceDimension), ComponentLocations.LeftSide))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, oArc.StartPoint.Y + Me.FaceDimension), New PointD(Me.StartX + Me.Width, oArc.StartPoint.Y + Me.FaceDimension), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, oArc.StartPoint.Y + Me.FaceDimension), oArc.EndPoint, ComponentLocations.RightSide))
                Me.oComponents.Add(oArc.GenerateReverseLine())

                bResults = True

            Case Is = FacingTypes.Right
                Dim oArc As New RadiusComponent(ComponentLocations.Sill)
                oArc.CenterPoint = New PointD(Me.StartX, Me.StartY + Me.Radius)
                oArc.Radius = Me.Radius
                oArc.StartAngle = 3 * Math.PI / 2
                oArc.EndAngle = (2 * Math.PI) - Math.Acos(Me.Width / Me.Radius)

                ' For Right facing, the higher end is EndPoint at 2π - acos(Width / Radius), so
                ' its Y sets the head height. The left side still starts from the lowest point
                ' (StartX, StartY).
                Me.oComponents.Add(New LineComponent(oArc.StartPoint, New PointD(Me.StartX, oArc.EndPoint.Y + Me.FaceDimension), ComponentLocations.LeftSide))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, oArc.EndPoint.Y + Me.FaceDimension), New PointD(Me.StartX + Me.Width, oArc.EndPoint.Y + Me.FaceDimension), ComponentLocations.Head))
                Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, oArc.EndPoint.Y + Me.FaceDimension), oArc.EndPoint, ComponentLocations.RightSide))
                ' The arc is reversed so that it runs from the right end, where the right side
                ' stops, back to the left side's first point.
                Me.oComponents.Add(oArc.GenerateReverseLine())

                bResults = True

        End Select

        Return bResults

    End Function

    ''' <summary>
    ''' Builds an S-curve from three arcs of Radius in both the head and the sill. In each curve,
    ''' two end arcs are centred directly above the corners and a middle arc is centred at
    ''' mid-width.
    ''' </summary>
    Private Function GC_OgeeOutOgeeIn() As Boolean

        Dim bResults As Boolean = False
        Dim dOutHypTopStart As Double
        Dim dOutHypTopEnd As Double
        Dim dOutHypBottomStart As Double
        Dim dOutHypBottomEnd As Double
        Dim dInHypTopStart As Double
        Dim dInHypTopEnd As Double
        Dim dInHypBottomStart As Double
        Dim dInHypBottomEnd As Double
        Dim ptOutArcTopCenter As PointD
        Dim dOutHypTop As Double
        Dim dOutHypBottom As Double
        Dim ptInArcTopCenter As PointD
        Dim dInHypTop As Double
        Dim dInHypBottom As Double
        Dim oVector As VectorComponent

        ' The result is sqrt((2 * Radius)^2 - (Width / 2)^2), so the middle centre lies exactly 2
        ' * Radius from each end centre and neighbouring circles touch. For example, Width 6 and
        ' Radius 2.5 give asin(0.6), cos 0.8, and a value of 4. Width above 4 * Radius makes
        ' Math.Asin return NaN.
        dOutHypTop = Math.Cos(Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)
        dOutHypBottom = Math.Cos(Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)

        ' The end centres sit Radius above the top corners at StartY + FaceDimension, so the point
        ' straight below each centre, at 3π/2, is the corner itself.
        Dim ptOutArcTopStart As PointD = New PointD(Me.StartX, Me.StartY + Me.FaceDimension + Me.Radius)
        ' The middle centre drops below the end centres by the value above. With Width 6 and
        ' Radius 2.5, it is at StartY + FaceDimension + 2.5 - 4 = StartY + FaceDimension - 1.5.
        ptOutArcTopCenter = New PointD(Me.StartX + (Me.Width / 2), ptOutArcTopStart.Y - dOutHypTop)
        Dim ptOutArcTopEnd As PointD = New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + Me.Radius)

        ' The vector from an end centre to the middle centre points at the spot where the two
        ' circles touch. Turning it by π gives the direction of that same spot as seen from the
        ' middle centre, which is where the middle arc must start or stop.
        oVector = New VectorComponent()
        oVector.GenerateFromStartPointEndPoint(ptOutArcTopStart, ptOutArcTopCenter)
        dOutHypTopStart = oVector.AbsoluteDirection
        oVector.Direction = oVector.Direction + Math.PI
        dOutHypTopEnd = oVector.AbsoluteDirection
        oVector = New VectorComponent()
        oVector.GenerateFromStartPointEndPoint(ptOutArcTopEnd, ptOutArcTopCenter)
        dOutHypBottomStart = oVector.AbsoluteDirection
        oVector.Direction = oVector.Direction + Math.PI
        dOutHypBottomEnd = oVector.AbsoluteDirection

        ' The sill curve is computed the same way, with centres based on StartY and no
        ' FaceDimension, so its end arcs meet the bottom corners.
        dInHypTop = Math.Cos(Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)
        dInHypBottom = Math.Cos(Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)

        ' The sill arcs are added right to left, after the right side comes down: first the right
        ' end arc from 3π/2, then the middle arc, then the left end arc back to (StartX, StartY).
        Dim ptInArcTopStart As PointD = New PointD(Me.StartX, Me.StartY + Me.Radius)
        ptInArcTopCenter = New PointD(Me.StartX + (Me.Width / 2), ptInArcTopStart.Y - dInHypTop)
        Dim ptInArcTopEnd As PointD = New PointD(Me.StartX + Me.Width, Me.StartY + Me.Radius)

        oVector = New VectorComponent()
        oVector.GenerateFromStartPointEndPoint(ptInArcTopStart, ptInArcTopCenter)
        dInHypTopStart = oVector.AbsoluteDirection
        oVector.Direction = oVector.Direction + Math.PI
        dInHypTopEnd = oVector.AbsoluteDirection
        oVector = New VectorComponent()
        oVector.GenerateFromStartPointEndPoint(ptInArcTopEnd, ptInArcTopCenter)
        dInHypBottomStart = oVector.AbsoluteDirection
        oVector.Direction = oVector.Direction + Math.PI
        dInHypBottomEnd = oVector.AbsoluteDirection

        'add the left side
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), ComponentLocations.LeftSide))

        'start the out arc in the head
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopStart, (3 * Math.PI / 2), dOutHypTopStart, ComponentLocations.Head))

        'do the center out arc in the head
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopCenter, dOutHypTopEnd, dOutHypBottomEnd, ComponentLocations.Head))

        'add the end out arc in the head
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopEnd, dOutHypBottomStart, (3 * Math.PI / 2), ComponentLocations.Head))

        'Add the right side
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY), ComponentLocations.RightSide))

        'start the in arc in the sill
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptInArcTopEnd, (3 * Math.PI / 2), dInHypBottomStart, ComponentLocations.Sill))

        'do the center in arc in the sill
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptInArcTopCenter, dInHypBottomEnd, dInHypTopEnd, ComponentLocations.Sill))


        'add the end in arc in the sill
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptInArcTopStart, dInHypTopStart, (3 * Math.PI / 2), ComponentLocations.Sill))

        bResults = True

        Return bResults

    End Function

    ''' <summary>
    ''' Builds the same three-arc S-curve in the head over a flat sill at StartY, using the same
    ''' centre and direction rules as the fully curved version.
    ''' </summary>
    Private Function GC_OgeeOutRectIn() As Boolean

        Dim bResults As Boolean = False
        Dim dOutHypTopStart As Double
        Dim dOutHypTopEnd As Double
        Dim dOutHypBottomStart As Double
        Dim dOutHypBottomEnd As Double
        Dim ptOutArcTopCenter As PointD
        Dim dOutHypTop As Double
        Dim dOutHypBottom As Double
        Dim oVector As VectorComponent

        dOutHypTop = Math.Cos(Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)
        dOutHypBottom = Math.Cos(Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)

        ' The end centres sit Radius above the top corners, so each end arc meets a side at its
        ' 3π/2 point.
        Dim ptOutArcTopStart As PointD = New PointD(Me.StartX, Me.StartY + Me.FaceDimension + Me.Radius)
        ptOutArcTopCenter = New PointD(Me.StartX + (Me.Width / 2), ptOutArcTopStart.Y - dOutHypTop)
        Dim ptOutArcTopEnd As PointD = New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension + Me.Radius)

        ' These are the touching directions from each end centre toward the middle centre; adding
        ' π gives the matching angles on the middle arc.
        oVector = New VectorComponent()
        oVector.GenerateFromStartPointEndPoint(ptOutArcTopStart, ptOutArcTopCenter)
        dOutHypTopStart = oVector.AbsoluteDirection
        oVector.Direction = oVector.Direction + Math.PI
        dOutHypTopEnd = oVector.AbsoluteDirection
        oVector = New VectorComponent()
        oVector.GenerateFromStartPointEndPoint(ptOutArcTopEnd, ptOutArcTopCenter)
        dOutHypBottomStart = oVector.AbsoluteDirection
        oVector.Direction = oVector.Direction + Math.PI
        dOutHypBottomEnd = oVector.AbsoluteDirection


        'add the left side
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), ComponentLocations.LeftSide))

        'start the out arc in the head
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopStart, (3 * Math.PI / 2), dOutHypTopStart, ComponentLocations.Head))

        'do the center out arc in the head
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopCenter, dOutHypTopEnd, dOutHypBottomEnd, ComponentLocations.Head))

        'add the end out arc in the head
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopEnd, dOutHypBottomStart, (3 * Math.PI / 2), ComponentLocations.Head))

        'Add the right side
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY), ComponentLocations.RightSide))
        ' A flat sill closes the loop from the bottom right corner back to (StartX, StartY).
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY), New PointD(Me.StartX, Me.StartY), ComponentLocations.Sill))

        bResults = True

        Return bResults

    End Function

    ''' <summary>
    ''' Builds a flat head at StartY + FaceDimension with the three-arc S-curve along the sill.
    ''' </summary>
    Private Function GC_RectOutOgeeIn() As Boolean

        Dim bResults As Boolean = False
        Dim dOutHypTopStart As Double
        Dim dOutHypTopEnd As Double
        Dim dOutHypBottomStart As Double
        Dim dOutHypBottomEnd As Double
        Dim ptOutArcTopCenter As PointD
        Dim dOutHypTop As Double
        Dim dOutHypBottom As Double
        Dim oVector As VectorComponent

        dOutHypTop = Math.Cos(Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)
        dOutHypBottom = Math.Cos(Math.Asin((Me.Width / 2) / (Me.Radius + Me.Radius))) * (Me.Radius + Me.Radius)

        ' The centres here are based on StartY with no FaceDimension. The 3π/2 point of each end
        ' arc is therefore a bottom corner, and the curve's middle peaks at StartY + 2 * Radius
        ' minus the centre drop (StartY + 1 with Width 6 and Radius 2.5).
        Dim ptOutArcTopStart As PointD = New PointD(Me.StartX, Me.StartY + Me.Radius)
        ptOutArcTopCenter = New PointD(Me.StartX + (Me.Width / 2), ptOutArcTopStart.Y - dOutHypTop)
        Dim ptOutArcTopEnd As PointD = New PointD(Me.StartX + Me.Width, Me.StartY + Me.Radius)

        ' These are the touching directions between the end circles and the middle circle, used
        ' below as the arcs' limits.
        oVector = New VectorComponent()
        oVector.GenerateFromStartPointEndPoint(ptOutArcTopStart, ptOutArcTopCenter)
        dOutHypTopStart = oVector.AbsoluteDirection
        oVector.Direction = oVector.Direction + Math.PI
        dOutHypTopEnd = oVector.AbsoluteDirection
        oVector = New VectorComponent()
        oVector.GenerateFromStartPointEndPoint(ptOutArcTopEnd, ptOutArcTopCenter)
        dOutHypBottomStart = oVector.AbsoluteDirection
        oVector.Direction = oVector.Direction + Math.PI
        dOutHypBottomEnd = oVector.AbsoluteDirection

        'add the left side
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY), New PointD(Me.StartX, Me.StartY + Me.FaceDimension), ComponentLocations.LeftSide))
        ' The head is a straight line at StartY + FaceDimension between the tops of the two sides.
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), ComponentLocations.Head))
        ' The right side comes down to the bottom right corner, where the sill S-curve begins its
        ' right-to-left run.
        Me.oComponents.Add(New LineComponent(New PointD(Me.StartX + Me.Width, Me.StartY + Me.FaceDimension), New PointD(Me.StartX + Me.Width, Me.StartY), ComponentLocations.RightSide))

        'start the out arc in the sill
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopEnd, (3 * Math.PI / 2), dOutHypBottomStart, ComponentLocations.Sill))

        'do the center out arc in the sill
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopCenter, dOutHypBottomEnd, dOutHypTopEnd, ComponentLocations.Sill))

        'add the end out arc in the sill
        Me.oComponents.Add(New RadiusComponent(Me.Radius, ptOutArcTopStart, dOutHypTopStart, (3 * Math.PI / 2), ComponentLocations.Sill))

        bResults = True

        Return bResults

    End Function

#End Region

End Class
