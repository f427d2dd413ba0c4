Option Strict On
Imports WeltaRia
Imports System.Runtime.CompilerServices

Public Module DrawingExtensions

    ''' <summary>
    ''' Gets the Horizontal Dimension Location that is the exact opposite of that provided.
    ''' </summary>
    ''' <param name="location">Location to get the opposite of</param>
    ''' <returns>Opposite Horizontal Dimension Location</returns>
    <Extension()>
    Public Function OppositeLocation(ByVal location As NonCS_DrawingLogic.HorizontalDimensionLocations) As NonCS_DrawingLogic.HorizontalDimensionLocations
        ' HorizontalDimensionLocations defines only Top and Bottom, so Case Else is reached only
        ' by an integer cast to this enum outside those values. A member added to the enum must
        ' also get a case here, or this throws.
        Select Case location
            Case NonCS_DrawingLogic.HorizontalDimensionLocations.Bottom
                Return NonCS_DrawingLogic.HorizontalDimensionLocations.Top
            Case NonCS_DrawingLogic.HorizontalDimensionLocations.Top
                Return NonCS_DrawingLogic.HorizontalDimensionLocations.Bottom
            Case Else
                Throw New NotImplementedException($"Opposite location is not implamented for HorizontalDimensionLocations.{location.ToString() }")
        End Select
    End Function

    ''' <summary>
    ''' Gets the Vertical Dimension Location that is the exact opposite of that provided.
    ''' </summary>
    ''' <param name="location">Location to get the opposite of</param>
    ''' <returns>Opposite Vertical Dimension Location</returns>
    <Extension()>
    Public Function OppositeLocation(ByVal location As NonCS_DrawingLogic.VerticalDimensionLocations) As NonCS_DrawingLogic.VerticalDimensionLocations
        ' Left and Right swap with each other, and the two short side locations swap with each
        ' other. A location never maps to a location of the other pair.
        Select Case location
            Case NonCS_DrawingLogic.VerticalDimensionLocations.NextToUnitShortSide
                Return NonCS_DrawingLogic.VerticalDimensionLocations.OppositeUnitShortSide
            Case NonCS_DrawingLogic.VerticalDimensionLocations.OppositeUnitShortSide
                Return NonCS_DrawingLogic.VerticalDimensionLocations.NextToUnitShortSide
            Case NonCS_DrawingLogic.VerticalDimensionLocations.Right
                Return NonCS_DrawingLogic.VerticalDimensionLocations.Left
            Case NonCS_DrawingLogic.VerticalDimensionLocations.Left
                Return NonCS_DrawingLogic.VerticalDimensionLocations.Right
            Case Else
                Throw New NotImplementedException($"Opposite location is not implemented for VerticalDimensionLocations.{location.ToString() }")
        End Select
    End Function

    ''' <summary>
    ''' Gets all components in the given list that have a given location.
    ''' </summary>
    ''' <param name="comps">List of components to get the components out of</param>
    ''' <param name="location">Locations to match for in the returned list</param>
    ''' <returns>List of components that have the given location or sub-locations of it.</returns>
    <Extension()>
    Public Function GetByLocation(ByVal comps As IList(Of IComponent), ByVal location As ComponentLocations, Optional ByVal exact As Boolean = False) As IList(Of IComponent)
        ' The result is always a new list. Empty input gives an empty list, not Nothing.
        If exact Then
            Return comps.Where(Function(component) component.ComponentLocation = location).ToList()
        End If

        ' Without exact, Top also matches TopLeft and TopRight, and Bottom also matches BottomLeft
        ' and BottomRight. Every other location, including Left and Right, matches only itself, so
        ' Left does not pick up TopLeft.
        Select Case location
            Case ComponentLocations.Top
                Dim locations = New ComponentLocations() {ComponentLocations.Top, ComponentLocations.TopLeft, ComponentLocations.TopRight}
                Return comps.Where(Function(component) locations.Contains(component.ComponentLocation)).ToList()
            Case ComponentLocations.Bottom
                Dim locations = New ComponentLocations() {ComponentLocations.Bottom, ComponentLocations.BottomLeft, ComponentLocations.BottomRight}
                Return comps.Where(Function(component) locations.Contains(component.ComponentLocation)).ToList()
            Case Else
                ' This must pass True. With False the call would land back in this Select and
                ' recurse without end.
                Return comps.GetByLocation(location, True)
        End Select
    End Function

    ''' <summary>
    ''' Gets all the components in the given list that are line components.
    ''' </summary>
    ''' <param name="comps">List to get the line components from.</param>
    ''' <returns>List of line components.</returns>
    <Extension()>
    Public Function LineComponents(ByVal comps As IList(Of IComponent)) As IList(Of LineComponent)
        ' Selection goes by the reported ComponentType, not the runtime type. DirectCast throws
        ' InvalidCastException if an item reports Line but is not a LineComponent.
        Return comps.Where(Function(comp) comp.ComponentType = ComponentTypes.Line).Select(Function(comp) DirectCast(comp, LineComponent)).ToList()
    End Function

    ''' <summary>
    ''' Gets all the components in the given list that are radius components.
    ''' </summary>
    ''' <param name="comps">List to get the radius components from.</param>
    ''' <returns>List of radius components.</returns>
    <Extension()>
    Public Function RadiusComponents(ByVal comps As IList(Of IComponent)) As IList(Of RadiusComponent)
        ' Same rule as LineComponents: an item reporting Radius must be a RadiusComponent, or the
        ' cast throws.
        Return comps.Where(Function(comp) comp.ComponentType = ComponentTypes.Radius).Select(Function(comp) DirectCast(comp, RadiusComponent)).ToList()
    End Function

    ''' <summary>
    ''' Whether the component lies on a cope joint, where a panel meets a rail: a straight line running level.
    ''' </summary>
    <Extension()>
    Public Function IsCj(ByVal comp As IComponent) As Boolean
        Return comp.ComponentType = ComponentTypes.Line AndAlso Math.Abs(comp.StartPoint.Y - comp.EndPoint.Y) < 0.001
    End Function

    ''' <summary>
    ''' The centre of the component, between its start and end points.
    ''' </summary>
    <Extension()>
    Public Function Centroid(ByVal comp As IComponent) As PointD
        Return comp.MidPoint
    End Function

    ''' <summary>
    ''' Copies the prime information from the given unit in to the drawing section provided.
    ''' </summary>
    ''' <param name="drawSection">Drawing section to copy the primes in to.</param>
    ''' <param name="unit">Unit to copy from.</param>
    ''' <param name="removeImageItems">If true, image masks are removed from the copied region primes.</param>
    ''' <param name="includeSubUnits">If true, the subunits primes will be copied also.</param>
    <Extension()>
    Public Sub CopyPrimesFromUnit(ByVal drawSection As DrawingSection, ByVal unit As AWindow, ByVal removeImageItems As Boolean, Optional ByVal includeSubUnits As Boolean = True)
        Dim pc = unit.GetPC(drawSection)
        ' Clearing before the copy makes a repeated call for the same section replace this unit's
        ' primes instead of adding a second set.
        pc.ClearPrimes()

        For Each layer As Controls.RenderControl.Primes.LayerContainer In unit.oPC.oLayers
            pc.AddLayer(layer.GetClone())
        Next

        If removeImageItems Then
            For Each layer As Controls.RenderControl.Primes.LayerContainer In pc.oLayers
                ' The query is deferred and runs when the loop below enumerates it. Only
                ' RegionItems are changed inside the loop, never oPrimes, so the enumeration stays
                ' valid.
                Dim drawRegions = From drawItem In layer.oPrimes.OfType(Of Controls.RenderControl.Primes.ADrawItems)
                                  Where drawItem.PrimeType = Controls.RenderControl.Primes.PrimeTypes.DrawRegion
                                  Select DirectCast(drawItem, Controls.RenderControl.Primes.DrawRegion)
                For Each region In drawRegions
                    ' The loop walks backwards so RemoveAt does not shift items not yet visited.
                    ' For example, with four items where 1 and 3 are masks, removing 3 leaves
                    ' indices 0 to 2 unchanged, and then 1 is removed.
                    For i As Integer = region.RegionItems.Count - 1 To 0 Step -1
                        If DirectCast(region.RegionItems(i), Controls.RenderControl.Primes.DrawRegion.RegionItem).Type = Controls.RenderControl.Primes.DrawRegion.RegionType.ImageMask Then
                            region.RegionItems.RemoveAt(i)
                        End If
                    Next
                Next
            Next
        End If

        If includeSubUnits Then
            ' Each sub-unit is copied with the same flags into the same section through its own
            ' call. The whole tree below the unit is therefore processed, not just one level.
            For Each au As AWindow In unit.SubUnits
                CopyPrimesFromUnit(drawSection, au, removeImageItems, includeSubUnits)
            Next
        End If
    End Sub

End Module
