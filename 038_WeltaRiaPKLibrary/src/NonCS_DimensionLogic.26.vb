' Works out which measurement types each drawing shape shows and which the user may edit, checks
' and applies position edits for intermediate rails and stiles inside their parent, carries glass
' size edits up to the parent window, and walks sub-unit trees to run per-type dimension logic.
' GetUnlockedDimensionsForShape starts from the list built by GetVisibleDimensionsForShape and
' removes entries from it. The three location-change routines follow one pattern: add the edited
' offset to an origin, test the result against the neighbouring rails or stiles with a clearance
' of 2, then either move the sub-unit or write the old value back into the dimension with
' AnsweredBy.Logic. The two CalculateAllSubUnitDimensions overloads recurse through nested
' sub-units. Sub-units without an ADP get the standard glass, slab, sash or insert logic, and
' rails that have an ADP are passed to ValidateIntRailDimensions.
Imports System.Collections.Generic
Imports System.Drawing
Imports WeltaRia.DoorModels.Elements
Imports WeltaRia.pk1.Functions
Imports WeltaRia.PK15
Imports WeltaRia.PK15.Enums
Imports WeltaRia.SharedLibrary
Imports System.Linq

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Returns a new array of 22 measurement types on every call, so a caller can change its copy
    ''' without affecting the next call.
    ''' </summary>
    Protected Function GetShapeBasedDimensionTypes() As ExtendedMeasurementTypes()
        Return {ExtendedMeasurementTypes.Width, ExtendedMeasurementTypes.Height, ExtendedMeasurementTypes.Diameter, ExtendedMeasurementTypes.HeightRight, ExtendedMeasurementTypes.WidthLeft, ExtendedMeasurementTypes.SweepAngle, ExtendedMeasurementTypes.InnerDiameter, ExtendedMeasurementTypes.OuterDiameter, ExtendedMeasurementTypes.InnerRadius, ExtendedMeasurementTypes.OuterRadius, ExtendedMeasurementTypes.AngleA, ExtendedMeasurementTypes.AngleB, ExtendedMeasurementTypes.Angle, ExtendedMeasurementTypes.Depth, ExtendedMeasurementTypes.CornerX, ExtendedMeasurementTypes.CornerY, ExtendedMeasurementTypes.Radius1, ExtendedMeasurementTypes.Radius2, ExtendedMeasurementTypes.Radius3, ExtendedMeasurementTypes.Radius4, ExtendedMeasurementTypes.Length, ExtendedMeasurementTypes.Thickness}
    End Function

    ''' <summary>
    ''' Every shape starts with Width and Height, and the Select then adds the extra types for that
    ''' shape. Door_Quarter_UR, Door_Quarter_UL and Ellipse_Quarter_UR also drop one of the two base
    ''' types. The capacity of 16 is only a starting size; the list still grows if more are added. A
    ''' new list is built on each call, so callers such as GetUnlockedDimensionsForShape may remove
    ''' items without affecting other calls.
    ''' </summary>
    Protected Function GetVisibleDimensionsForShape(ByVal SourceShape As ExtendedShapes) As List(Of ExtendedMeasurementTypes)
        Dim ret As New List(Of ExtendedMeasurementTypes)(16)
        ret.Add(ExtendedMeasurementTypes.Width)
        ret.Add(ExtendedMeasurementTypes.Height)

        Select Case SourceShape
            ' Rectangle, Slab, None, Parametric and Circle all end with just Width and Height.
            Case ExtendedShapes.Rectangle, ExtendedShapes.Slab
                'we don't want to add any additional dimensions here...
            Case ExtendedShapes.None, ExtendedShapes.Parametric
                'no other dimensions
            Case ExtendedShapes.Circle
                ' No extra dimensions needed
            Case ExtendedShapes.Port_Circle
                ret.Add(ExtendedMeasurementTypes.CornerY)
            Case ExtendedShapes.TriangleC
                ret.Add(ExtendedMeasurementTypes.HeightRight)
                ret.Add(ExtendedMeasurementTypes.CornerY)
            Case ExtendedShapes.TriangleA
                ret.Add(ExtendedMeasurementTypes.HeightRight)
                ret.Add(ExtendedMeasurementTypes.Radius3)
                ret.Add(ExtendedMeasurementTypes.CornerY)
            Case ExtendedShapes.TriangleB
                ret.Add(ExtendedMeasurementTypes.Radius3)
            Case ExtendedShapes.TriangleD
                ret.Add(ExtendedMeasurementTypes.HeightRight)
                ret.Add(ExtendedMeasurementTypes.Radius3)
                ret.Add(ExtendedMeasurementTypes.WidthLeft)
                ret.Add(ExtendedMeasurementTypes.CornerY)
            Case ExtendedShapes.TriangleE
                ret.Add(ExtendedMeasurementTypes.Radius3)
                ret.Add(ExtendedMeasurementTypes.WidthLeft)
                ret.Add(ExtendedMeasurementTypes.CornerY)
            Case ExtendedShapes.QuarterCircle_LL, ExtendedShapes.Fixed_One_Curved_Side_Equal_Heights
                ret.Add(ExtendedMeasurementTypes.Depth)
            Case ExtendedShapes.QuarterCircle_LR, ExtendedShapes.Fixed_One_Curved_Side
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.Radius3)
            Case ExtendedShapes.QuarterCircle_UL, ExtendedShapes.Fixed_One_Curved_Side_Equal_Heights2
                ret.Add(ExtendedMeasurementTypes.HeightRight)
                ret.Add(ExtendedMeasurementTypes.Depth)
            Case ExtendedShapes.QuarterCircle_UR, ExtendedShapes.Fixed_One_Curved_Side2
                ret.Add(ExtendedMeasurementTypes.HeightRight)
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.Radius3)
            Case ExtendedShapes.Ellipse_Left
                ret.Add(ExtendedMeasurementTypes.InnerRadius)
                ret.Add(ExtendedMeasurementTypes.OuterRadius)
            Case ExtendedShapes.Ellipse_Right
                ret.Add(ExtendedMeasurementTypes.InnerRadius)
                ret.Add(ExtendedMeasurementTypes.OuterRadius)
                ret.Add(ExtendedMeasurementTypes.Radius3)
            Case ExtendedShapes.Ellipse_Top
                ret.Add(ExtendedMeasurementTypes.InnerRadius)
                ret.Add(ExtendedMeasurementTypes.OuterRadius)
            Case ExtendedShapes.Ellipse_Bottom
                ret.Add(ExtendedMeasurementTypes.InnerRadius)
                ret.Add(ExtendedMeasurementTypes.OuterRadius)
                ret.Add(ExtendedMeasurementTypes.Radius3)
            Case ExtendedShapes.Fixed_One_Rectangular_Side
                ret.Add(ExtendedMeasurementTypes.Depth)
            Case ExtendedShapes.Fixed_One_Rectangular_Side2
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.Radius3)
            Case ExtendedShapes.Fixed_One_Curved_Side_Different_Heights
                ret.Add(ExtendedMeasurementTypes.Depth)
            Case ExtendedShapes.Ellipse_Special2
                ret.Add(ExtendedMeasurementTypes.InnerRadius)
                ret.Add(ExtendedMeasurementTypes.OuterRadius)
            Case ExtendedShapes.Special_Triangle_Shape_00
                ret.Add(ExtendedMeasurementTypes.Depth)
            Case ExtendedShapes.Special_Triangle_Shape_15
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.Radius3)
            ' These Gothic variants share one set of extras: Width, Height, Depth, Diameter.
            Case ExtendedShapes.Gothic_Right1, ExtendedShapes.Gothic_Right2, ExtendedShapes.Gothic_Right3, ExtendedShapes.Gothic_Left1, ExtendedShapes.Gothic_Left2, ExtendedShapes.Gothic_Left3, ExtendedShapes.Gothic_Top1, ExtendedShapes.Gothic_Bottom7, ExtendedShapes.Gothic_Left6, ExtendedShapes.Gothic_Top7, ExtendedShapes.Gothic_Left5, ExtendedShapes.Gothic_Left4, ExtendedShapes.Gothic_Right6, ExtendedShapes.Gothic_Right5, ExtendedShapes.Gothic_Right4
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.Diameter)
            ' This Gothic group has the same extras as the group above plus HeightRight.
            Case ExtendedShapes.Gothic_Right10, ExtendedShapes.Gothic_Right11, ExtendedShapes.Gothic_Right12, ExtendedShapes.Gothic_Left10, ExtendedShapes.Gothic_Left11, ExtendedShapes.Gothic_Left12, ExtendedShapes.Gothic_Top10, ExtendedShapes.Gothic_Bottom10, ExtendedShapes.Gothic_Bottom12, ExtendedShapes.Gothic_Bottom11
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Add(ExtendedMeasurementTypes.HeightRight)
            Case ExtendedShapes.PortDoor_Insert_Top, ExtendedShapes.PortDoor_Insert_Bottom, ExtendedShapes.PortDoor_Insert_TopBottom
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Add(ExtendedMeasurementTypes.HeightRight)
                ret.Add(ExtendedMeasurementTypes.Depth)
            ' Adds first and then removes, so the result here is {Width, Diameter}.
            Case ExtendedShapes.Door_Quarter_UR
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Remove(ExtendedMeasurementTypes.Height)
            ' Result is {Height, Diameter}; Width is gone.
            Case ExtendedShapes.Door_Quarter_UL
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Remove(ExtendedMeasurementTypes.Width)
            Case ExtendedShapes.SideLite_Notch
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Add(ExtendedMeasurementTypes.Depth)
            Case ExtendedShapes.Ellipse_CW
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.SweepAngle)
            Case ExtendedShapes.EdgeGuard
                ret.Add(ExtendedMeasurementTypes.Depth)
            Case ExtendedShapes.ClosedX
                ret.Add(ExtendedMeasurementTypes.Diameter)
            Case ExtendedShapes.ClosedXFromTop
                ret.Add(ExtendedMeasurementTypes.Depth)
            Case ExtendedShapes.Ellipse_CCW
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.SweepAngle)
            ' Result is {Height, Diameter, WidthLeft}.
            Case ExtendedShapes.Ellipse_Quarter_UR
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Add(ExtendedMeasurementTypes.WidthLeft)
                ret.Remove(ExtendedMeasurementTypes.Width)
            Case ExtendedShapes.Louver_A
                ret.Add(ExtendedMeasurementTypes.Diameter)
            Case ExtendedShapes.Louver_B
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.HeightRight)
            Case ExtendedShapes.Louver_C
                ret.Add(ExtendedMeasurementTypes.Diameter)
                ret.Add(ExtendedMeasurementTypes.Depth)
                ret.Add(ExtendedMeasurementTypes.Radius3)
                ret.Add(ExtendedMeasurementTypes.HeightRight)
            Case ExtendedShapes.Glass_Spandrel
                ret.Add(ExtendedMeasurementTypes.WidthLeft)
            Case ExtendedShapes.WeepHole_B, ExtendedShapes.WeepHole_A, ExtendedShapes.WeepHole_C, ExtendedShapes.WeepHole_D, ExtendedShapes.WeepHole_E
                ret.Add(ExtendedMeasurementTypes.Diameter)
            Case ExtendedShapes.ExitDevice_Wide, ExtendedShapes.ExitDevice_wwl, ExtendedShapes.ExitDevice_NarrowStile
                ret.Add(ExtendedMeasurementTypes.Diameter)
            Case ExtendedShapes.CrossBar
                ret.Add(ExtendedMeasurementTypes.Diameter)
            Case ExtendedShapes.PullBar
                ret.Add(ExtendedMeasurementTypes.Diameter)
            Case ExtendedShapes.PortTriangle_Left, ExtendedShapes.PortTriangle_Right
                ret.Add(ExtendedMeasurementTypes.CornerY)
                ret.Add(ExtendedMeasurementTypes.Angle)
                ret.Add(ExtendedMeasurementTypes.HeightRight)
            ' Any shape not listed keeps only Width and Height. Debug.Print writes only in debug
            ' builds, so release builds give no sign of the fallback.
            Case Else
                Debug.Print("unknown")
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Works out which of the visible types stay editable. It takes the visible list and removes
    ''' shape-specific entries. Then, if Diameter is present, it usually removes Height. Example:
    ''' Louver_B is visible as {Width, Height, Diameter, Depth, HeightRight} and unlocked as {Width,
    ''' Diameter, Depth, HeightRight}. PortDoor_Insert_Top is visible as {Width, Height, Diameter,
    ''' HeightRight, Depth}; it loses Depth here and Height below, ending as {Width, Diameter,
    ''' HeightRight}.
    ''' </summary>
    Protected Function GetUnlockedDimensionsForShape(ByVal SourceShape As ExtendedShapes) As List(Of ExtendedMeasurementTypes)
        Dim ret As List(Of ExtendedMeasurementTypes) = GetVisibleDimensionsForShape(SourceShape)
        Select Case SourceShape
            ' Port door inserts show Depth but never allow it to be edited.
            Case ExtendedShapes.PortDoor_Insert_Top, ExtendedShapes.PortDoor_Insert_Bottom, ExtendedShapes.PortDoor_Insert_TopBottom
                ret.Remove(ExtendedMeasurementTypes.Depth)
            ' EdgeGuard is visible as {Width, Height, Depth} and ends with only Depth editable. It
            ' has no Diameter, so the block below leaves it alone.
            Case ExtendedShapes.EdgeGuard
                ret.Remove(ExtendedMeasurementTypes.Diameter)
                ret.Remove(ExtendedMeasurementTypes.Width)
                ret.Remove(ExtendedMeasurementTypes.Height)
        End Select

        ' When a shape has a diameter, one of its base sizes is treated as following from it and
        ' is locked.
        If ret.Contains(ExtendedMeasurementTypes.Diameter) Then
            Select Case SourceShape
                ' Both shapes are equality matches; Is = applies only to the first. These are the
                ' two quarter shapes whose remaining base type is Height, so Width is the one
                ' removed. For them the Contains check means nothing happens, because the visible
                ' list already lacks Width.
                Case Is = ExtendedShapes.Door_Quarter_UL, ExtendedShapes.Ellipse_Quarter_UR
                    If ret.Contains(ExtendedMeasurementTypes.Width) Then ret.Remove(ExtendedMeasurementTypes.Width)
                ' ClosedX keeps both Width and Height editable alongside Diameter.
                Case ExtendedShapes.ClosedX
                Case Else
                    ' Shapes that were already stripped of Height, such as Door_Quarter_UR, pass
                    ' the Contains test as false and stay unchanged.
                    If ret.Contains(ExtendedMeasurementTypes.Height) Then ret.Remove(ExtendedMeasurementTypes.Height)
            End Select
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Gets the door-model unit setup through the library function dispatcher with fixed class and
    ''' function names. Only when that setup asks for presets to be processed does it run them on
    ''' the window's dimensions. CType needs the returned object to be a DoorModelUnitSetup.
    ''' </summary>
    Private Sub FilterDimensionsByDoorModel(ByVal window As AWindow)
        Dim unitSetup As DoorModelUnitSetup
        Dim settings As DoorModels.PresetProcessingSettings
        unitSetup = CType(LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GetDoorModelUnitSetup", New Object() {window}), DoorModelUnitSetup)
        If unitSetup.ShouldProcessPresets Then
            ' Builds a new settings object from the unit setup's settings, then limits its action
            ' to dimension filtering before passing it on.
            settings = New DoorModels.PresetProcessingSettings(unitSetup.PresetProcessingSettings)
            settings.Actions = DoorModels.PresetProcessingActions.FilterDimensions
            DoorModels.PresetsHelper.ProcessPresetsForWindowDimensions(unitSetup.Presets, settings, window)
        End If
    End Sub

    ''' <summary>
    ''' NewDimension.Value is the rail's offset from the parent's StartY, so newTop is an absolute
    ''' Y. Example: parent StartY 100, height 500, and one rail of height 10. A value of 50 gives
    ''' newTop 150, which lies inside the limits 102 and 598, so StartY becomes 150. A value of 1
    ''' gives 101, which is below 102, so the dimension reverts. The neighbour limits come from list
    ''' order, so they are only correct if the rail list runs top to bottom.
    ''' </summary>
    Protected Sub IntRailLocationChangeLogic(ByVal SourceSubUnit As AWindow, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension)
        If SourceSubUnit.ParentWindow Is Nothing Then Return
        Dim isValid As Boolean
        Dim newTop, parentHeight As Single
        Dim parent As AWindow = SourceSubUnit.ParentWindow
        newTop = parent.StartY + NewDimension.Value
        parentHeight = parent.Height
        ' Without a finite, positive parent height there is no range to test against, so any
        ' position is accepted.
        If Single.IsNaN(parentHeight) OrElse Single.IsInfinity(parentHeight) OrElse parentHeight <= 0 Then
            isValid = True
        Else
            Dim upperLimit, lowerLimit As Single
            Dim index As Integer
            Dim rails As WindowList = parent.SubUnits.GetByType(SubUnitTypes.IntermediateRail)
            index = rails.IndexOf(SourceSubUnit)
            ' IndexOf gives -1 for a rail that is not in the list, and the last rail's index is
            ' Count - 1. Both cases use the parent's bottom edge as the lower limit; any other
            ' rail uses the top of the next rail.
            If index < 0 Or index > rails.Count - 2 Then
                lowerLimit = parentHeight
                lowerLimit += parent.StartY
            Else
                Dim nextRail As AWindow = rails(index + 1)
                lowerLimit = nextRail.StartY
            End If
            ' Keeps a clearance of 2 from the next rail or the parent bottom; the upper limit gets
            ' the same clearance below.
            lowerLimit -= 2
            ' The first rail, and a rail not found in the list, are limited by the parent's top;
            ' any other rail by the bottom of the previous rail.
            If index <= 0 Then
                upperLimit = parent.StartY
            Else
                Dim previousRail As AWindow = rails(index - 1)
                upperLimit = previousRail.StartY + previousRail.Height
            End If
            upperLimit += 2
            ' The whole rail, from newTop down to newTop plus its height, must fit between the two
            ' limits.
            isValid = newTop >= upperLimit And newTop + SourceSubUnit.Height <= lowerLimit
        End If
        If isValid Then
            SourceSubUnit.StartY = newTop
        Else
            ' A rejected edit leaves StartY as it was and writes the old value back into the
            ' dimension, marked as answered by logic.
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
        End If
    End Sub

    ''' <summary>
    ''' Same check as IntRailLocationChangeLogic but along X, using the parent's StartX and Width
    ''' and the list of intermediate stiles. Example: parent StartX 0, width 300, and two stiles of
    ''' width 5, the first at StartX 100. Moving the second stile to offset 104 gives a left limit
    ''' of 100 + 5 + 2 = 107. Since 104 &lt; 107, the value reverts.
    ''' </summary>
    Protected Sub IntStileLocationChangeLogic(ByVal SourceSubUnit As AWindow, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension)
        If SourceSubUnit.ParentWindow Is Nothing Then Return
        Dim isValid As Boolean
        Dim newLeft, parentWidth As Single
        Dim parent As AWindow = SourceSubUnit.ParentWindow
        newLeft = parent.StartX + NewDimension.Value
        parentWidth = parent.Width
        If Single.IsNaN(parentWidth) OrElse Single.IsInfinity(parentWidth) OrElse parentWidth <= 0 Then
            isValid = True
        Else
            Dim leftLimit, rightLimit As Single
            Dim index As Integer
            Dim stiles As WindowList = parent.SubUnits.GetByType(SubUnitTypes.IntermediateStile)
            index = stiles.IndexOf(SourceSubUnit)
            ' A stile not found, or the last stile, is limited on the right by the parent's right
            ' edge; any other by the next stile's left edge.
            If index < 0 Or index > stiles.Count - 2 Then
                rightLimit = parentWidth + parent.StartX
            Else
                Dim nextStile As AWindow = stiles(index + 1)
                rightLimit = nextStile.StartX
            End If
            rightLimit -= 2
            ' The first stile, or one not found, is limited by the parent's left edge; any other
            ' by the right edge of the previous stile.
            If index <= 0 Then
                leftLimit = parent.StartX
            Else
                Dim previousStile As AWindow = stiles(index - 1)
                leftLimit = previousStile.StartX + previousStile.Width
            End If
            leftLimit += 2
            isValid = newLeft >= leftLimit And newLeft + SourceSubUnit.Width <= rightLimit
        End If
        If isValid Then
            SourceSubUnit.StartX = newLeft
        Else
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the plain rail check, the outer limits come from the door system of the rail's
    ''' parametric object, not from the parent window, and newTop is measured from the windowset's
    ''' StartY. Neighbouring rails are the parent window's continuous intermediate rails. Both the
    ''' parent windowset and the parent window must be set, or the edit is ignored.
    ''' </summary>
    Private Sub ContinuousIntRailLocationChangeLogic(ByVal SourceSubUnit As AWindow, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension)
        If SourceSubUnit.ParentWindowset Is Nothing Then Return
        Dim isValid As Boolean
        Dim minY, newTop, maxY As Single
        Dim index As Integer
        Dim rails As WindowList
        Dim bounds As RectangleF
        Dim parentWindow As AWindow
        Dim windowset As AWindowset = SourceSubUnit.ParentWindowset
        If SourceSubUnit.ParentWindow Is Nothing Then Return
        parentWindow = SourceSubUnit.ParentWindow
        rails = parentWindow.SubUnits.GetByType(SubUnitTypes.ContinuousIntermediateRail)
        index = rails.IndexOf(SourceSubUnit)
        ' The door system's bounding rectangle supplies left and right. Top and bottom are then
        ' replaced with the highest and lowest curved bounds. If the ADP is not this parametric
        ' type, bounds keeps its default all-zero value, and the check below accepts the edit.
        If Not IsNothing(SourceSubUnit.ADP) AndAlso TypeOf SourceSubUnit.ADP Is SnRContinuousIntermediateRailParametric Then
            bounds = DirectCast(SourceSubUnit.ADP, SnRContinuousIntermediateRailParametric).ParentDoorSystem.GetBoundingRectangle(DirectCast(SourceSubUnit.ADP, SnRContinuousIntermediateRailParametric).CalculationSpecifications.RailVerticalBoundsOption, DirectCast(SourceSubUnit.ADP, SnRContinuousIntermediateRailParametric).CalculationSpecifications.RailHorizontalBoundsOption)
            bounds = RectangleF.FromLTRB(bounds.Left, CSng(DirectCast(SourceSubUnit.ADP, SnRContinuousIntermediateRailParametric).ParentDoorSystem.GetHighestCurvedBound()), bounds.Right, CSng(DirectCast(SourceSubUnit.ADP, SnRContinuousIntermediateRailParametric).ParentDoorSystem.GetLowestCurvedBound()))
        End If
        ' maxY takes the rectangle's Top and minY its Bottom. The range test runs only when Top is
        ' greater than Bottom, which happens when the highest curved bound is numerically larger
        ' than the lowest one.
        maxY = bounds.Top
        minY = bounds.Bottom
        newTop = windowset.StartY + NewDimension.Value
        ' Example: curved bounds of 800 and 0 and a single rail of height 20. With windowset
        ' StartY 0 and a value of 100, the limits become 2 and 798, and 100 to 120 fits, so the
        ' rail moves.
        If maxY <= minY Then
            isValid = True
        Else
            ' The empty Then branch keeps the bounds' Top as the limit for the last rail or for a
            ' rail not found in the list.
            If index < 0 Or index > rails.Count - 2 Then
            Else
                Dim nextRail As AWindow = rails(index + 1)
                maxY = nextRail.StartY
            End If
            maxY -= 2
            ' Only rails after the first are limited by the previous rail's bottom; otherwise minY
            ' stays at the bounds' Bottom.
            If index > 0 Then
                Dim previousRail As AWindow = rails(index - 1)
                minY = previousRail.StartY + previousRail.Height
            End If
            minY += 2
            isValid = newTop >= minY And newTop + SourceSubUnit.Height <= maxY
        End If
        If isValid Then
            SourceSubUnit.StartY = newTop
        Else
            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
        End If
    End Sub

    ''' <summary>
    ''' Only glass sub-units react, and only to the "Glass Width" and "Glass Height" dimensions.
    ''' Every other type or name is ignored. The parent window is sized 2 larger than the glass:
    ''' Glass Width 30 gives a parent Width of 32.
    ''' </summary>
    Public Overridable Sub StandardSubUnitDimensionChangeLogic(ByVal SourceSubUnit As AWindow, ByVal NewDimension As Dimension, ByVal OldDimension As Dimension)
        Select Case SourceSubUnit.SubUnitType
            Case SubUnitTypes.Glass
                Select Case NewDimension.BackendName
                    Case "Glass Width"
                        SourceSubUnit.ParentWindow.Width = NewDimension.Value + 2
                        ' When the parent has a matching "Call Width" or "Call Height" dimension,
                        ' its current answer is set to -99 after the parent size changes.
                        If SharedLibrary.QnAHelpers.DimensionExists(SourceSubUnit.ParentWindow, "Call Width") Then
                            SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(SourceSubUnit.ParentWindow.Dimensions("Call Width"), -99)
                        End If
                    Case "Glass Height"
                        SourceSubUnit.ParentWindow.Height = NewDimension.Value + 2
                        If SharedLibrary.QnAHelpers.DimensionExists(SourceSubUnit.ParentWindow, "Call Height") Then
                            SharedLibrary.QnAHelpers.SetDimensionCurrentAnswer(SourceSubUnit.ParentWindow.Dimensions("Call Height"), -99)
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Top-level pass over a window's direct sub-units. Sub-units without an ADP get standard logic
    ''' by type, and this window is passed as their parent sub-unit. Sash is handled only at this
    ''' level. Each sub-unit's children are then handled by the nested overload, whether or not the
    ''' sub-unit has an ADP.
    ''' </summary>
    Private Sub CalculateAllSubUnitDimensions(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow)
        For Each subUnit As AWindow In SourceWindow.SubUnits
            If subUnit.ADP Is Nothing Then
                Select Case subUnit.SubUnitType
                    Case SubUnitTypes.Glass
                        StandardGlassSubUnitDimensionLogic(SourceWindowset, SourceWindow, subUnit, SourceWindow)
                    Case SubUnitTypes.Slab
                        StandardSlabSubUnitDimensionLogic(SourceWindowset, SourceWindow, subUnit, SourceWindow)
                    Case SubUnitTypes.Sash
                        StandardSashSubUnitDimensionLogic(SourceWindowset, SourceWindow, subUnit, SourceWindow)
                    Case SubUnitTypes.Insert
                        StandardInsertSubUnitDimensionLogic(SourceWindowset, SourceWindow, subUnit)
                End Select
            End If
            CalculateAllSubUnitDimensions(SourceWindowset, SourceWindow, subUnit)
        Next
    End Sub

    ''' <summary>
    ''' Nested pass. It passes Nothing as the parent sub-unit and has no Sash case. Sub-units that
    ''' have an ADP go through rail validation instead of the standard logic, and the Boolean it
    ''' returns is not used here. The recursion goes down to the deepest sub-unit.
    ''' </summary>
    Private Sub CalculateAllSubUnitDimensions(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow)
        For Each subUnit As AWindow In SourceSubUnit.SubUnits
            Dim isContinuous As Boolean
            Dim railQuestion As Question
            If subUnit.ADP Is Nothing Then
                Select Case subUnit.SubUnitType
                    Case SubUnitTypes.Glass
                        StandardGlassSubUnitDimensionLogic(SourceWindowset, SourceWindow, subUnit, Nothing)
                    Case SubUnitTypes.Slab
                        StandardSlabSubUnitDimensionLogic(SourceWindowset, SourceWindow, subUnit, Nothing)
                    Case SubUnitTypes.Insert
                        StandardInsertSubUnitDimensionLogic(SourceWindowset, SourceWindow, subUnit)
                End Select
            Else
                Select Case subUnit.SubUnitType
                    Case SubUnitTypes.IntermediateRail
                        ' Set on every pass because a VB local declared inside a loop body without
                        ' an initializer keeps its value from the previous iteration.
                        isContinuous = False
                        railQuestion = subUnit.QuestionGroups.FindQuestion("Rail Continuous")
                        ' A plain intermediate rail whose "Rail Continuous" question is answered
                        ' "Yes" skips validation. A rail without that question is validated.
                        If railQuestion IsNot Nothing AndAlso railQuestion.CurrentStringValue = "Yes" Then
                            isContinuous = True
                        End If
                        If Not isContinuous Then
                            ValidateIntRailDimensions(subUnit)
                        End If
                    Case SubUnitTypes.ContinuousIntermediateRail
                        ValidateIntRailDimensions(subUnit)
                End Select
            End If
            CalculateAllSubUnitDimensions(SourceWindowset, SourceWindow, subUnit)
        Next
    End Sub

    ''' <summary>
    ''' Acts only when the sub-unit's ADP is an AAdvacnedDrawingParametric, and returns True if it
    ''' changed any dimension. A shape of None gets default values filled in. A sub-unit with
    ''' children of its own gets minimum sizes enforced for ClosedX and SideLite_Notch. A None shape
    ''' matches neither minimum case, so at most one of the two parts changes values for a given
    ''' shape.
    ''' </summary>
    Private Function ValidateIntRailDimensions(ByVal SourceSubUnit As AWindow) As Boolean
        Dim changed As Boolean = False
        Dim parametric As AAdvacnedDrawingParametric = TryCast(SourceSubUnit.ADP, AAdvacnedDrawingParametric)
        If parametric IsNot Nothing Then
            If parametric.Shape = ExtendedShapes.None Then
                Dim diameterDim, depthDim As Dimension
                ' Width is copied from the parent parametric only when both the parametric and the
                ' sub-unit report zero width. DirectCast needs the parent parametric to be the
                ' same type.
                If parametric.Width = 0 AndAlso SourceSubUnit.Width = 0 AndAlso parametric.ParentParametric IsNot Nothing Then
                    Dim widthDim As Dimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.Width)
                    If widthDim IsNot Nothing Then
                        widthDim.SetValueAndAnsweredBy(CSng(DirectCast(parametric.ParentParametric, AAdvacnedDrawingParametric).Width), AnsweredBy.Logic)
                        changed = True
                    End If
                End If
                diameterDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.Diameter)
                ' A missing or non-positive diameter takes the first standard-diameter answer that
                ' is visible and has a positive value, in list order. That answer is also made
                ' current, so the two dimensions agree.
                If diameterDim IsNot Nothing AndAlso diameterDim.Value <= 0 Then
                    Dim sizeDim As Dimension = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.StandardDiameter)
                    If sizeDim IsNot Nothing Then
                        For Each sizeAnswer As Answer In sizeDim.Answers
                            If sizeAnswer.Visible And sizeAnswer.FloatValue > 0 Then
                                diameterDim.SetValueAndAnsweredBy(sizeAnswer.FloatValue, AnsweredBy.Logic)
                                sizeDim.SetCurrentAnswerAndAnsweredBy(sizeAnswer, AnsweredBy.Logic)
                                changed = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                ' For a None shape any positive depth is forced back to zero.
                depthDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.Depth)
                If depthDim IsNot Nothing AndAlso depthDim.Value > 0 Then
                    depthDim.SetValueAndAnsweredBy(0, AnsweredBy.Logic)
                    changed = True
                End If
            End If
            If SourceSubUnit.SubUnits.Count <> 0 Then
                Dim heightDim, railDiameterDim As Dimension
                Dim minHeight As Single
                Dim railDepthDim, holeDiameterDim As Dimension
                Dim minDepth As Single
                Select Case parametric.Shape
                    Case ExtendedShapes.ClosedX
                        heightDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.Height)
                        ' A height of zero or less is left alone; only a set height is raised to
                        ' the minimum.
                        If heightDim IsNot Nothing AndAlso heightDim.Value > 0 Then
                            railDiameterDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.Diameter)
                            If railDiameterDim IsNot Nothing Then
                                ' The height must leave room for two diameters plus 2. Example:
                                ' diameter 5 gives a minimum of 12, so a height of 10 is raised to
                                ' 12.
                                minHeight = 2 + railDiameterDim.Value * 2
                                If heightDim.Value < minHeight Then
                                    heightDim.SetValueAndAnsweredBy(minHeight, AnsweredBy.Logic)
                                    changed = True
                                End If
                            End If
                        End If
                    Case ExtendedShapes.SideLite_Notch
                        railDepthDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.Depth)
                        If railDepthDim IsNot Nothing AndAlso railDepthDim.Value > 0 Then
                            holeDiameterDim = SourceSubUnit.Dimensions.FindByType(MeasurementTypes.Diameter)
                            If holeDiameterDim IsNot Nothing Then
                                ' The depth must be at least half of the hole diameter plus 2.
                                ' Example: diameter 6 gives (2 + 6) / 2 = 4, so a depth of 3 is
                                ' raised to 4.
                                minDepth = (2 + holeDiameterDim.Value) / 2
                                If railDepthDim.Value < minDepth Then
                                    railDepthDim.SetValueAndAnsweredBy(minDepth, AnsweredBy.Logic)
                                    changed = True
                                End If
                            End If
                        End If
                End Select
            End If
        End If
        Return changed
    End Function

    ''' <summary>
    ''' Chooses between two slab routines. It uses the drawing-based one only when cached drawing
    ''' info exists for the window and its parametric name is "MultiPanelDoor"; otherwise it uses
    ''' the calculated one. AndAlso keeps drawingInfo from being read when the cache lookup fails.
    ''' </summary>
    Public Overridable Sub StandardSlabSubUnitDimensionLogic(ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal SourceSubUnit As AWindow, Optional ByVal SourceParentSubUnit As AWindow = Nothing)
        Dim drawingInfo As DrawingInformation
        drawingInfo = Nothing
        If SharedLibrary.TryGetDrawingInfoCache(SourceWindow, drawingInfo) AndAlso drawingInfo.ParametricName = "MultiPanelDoor" Then
            StandardSlabSubUnitDimensionLogicFromDrawing(SourceWindowset, SourceWindow, SourceSubUnit, SourceParentSubUnit)
        Else
            StandardSlabSubUnitDimensionLogicCalculated(SourceWindowset, SourceWindow, SourceSubUnit, SourceParentSubUnit)
        End If
    End Sub

End Class
