Imports WeltaRia
Imports WeltaRiaAppConfig


Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

#Region " Constants "

#End Region

#Region " Shared Functions "


    Public Shared Function GetGlassFromLocation(ByVal window As AWindow, ByVal TargetLocation As GlassLocations) As Glass

        ' An empty glass list returns early, so no warning is logged for it.
        If window.glass.Count = 0 Then Return Nothing

        Dim SortKeys(window.glass.Count - 1) As Single
        Dim GlassToSort(window.glass.Count - 1) As Glass

        ' Stacked product types are ordered by StartY and all others by StartX. Adding a product
        ' type here also decides which axis its panes are ranked on in the lookup below.
        Select Case window.ProductType
            Case ProductTypes.FullView,
                 ProductTypes.Sash,
                 ProductTypes.HorizontalPairConsolidated,
                 ProductTypes.Vent,
                 ProductTypes.Sash_With_Lite

                For i As Integer = 0 To window.glass.Count - 1
                    GlassToSort(i) = window.glass(i)
                    SortKeys(i) = GlassToSort(i).StartY
                Next
            Case Else
                For i As Integer = 0 To window.glass.Count - 1
                    GlassToSort(i) = window.glass(i)
                    SortKeys(i) = GlassToSort(i).StartX
                Next
        End Select

        ' Array.Sort reorders GlassToSort in step with SortKeys, so index 0 becomes the pane with
        ' the smallest coordinate. Panes with equal keys may come out in either order, because
        ' this sort is not stable.
        Array.Sort(SortKeys, GlassToSort)

        Dim RetGlass As Glass = Nothing
        ' A location resolves only when the pane count matches the count listed for the product
        ' type. A mismatched count, an unlisted type, or a location that is not valid for the type
        ' all leave RetGlass as Nothing.
        Select Case window.ProductType
            ' On the Y axis, index 0 maps to Bottom, so a smaller StartY is taken as lower. For
            ' example, panes with StartY 40 and 0 sort to (0, 40), so Bottom is the pane at 0 and
            ' Top is the pane at 40.
            Case ProductTypes.FullView, ProductTypes.Sash, ProductTypes.Sash_With_Lite, ProductTypes.Vent
                If GlassToSort.Length = 2 Then
                    Select Case TargetLocation
                        Case GlassLocations.Bottom : RetGlass = GlassToSort(0)
                        Case GlassLocations.Top : RetGlass = GlassToSort(1)
                    End Select
                End If
                If GlassToSort.Length = 3 Then
                    Select Case TargetLocation
                        Case GlassLocations.Bottom : RetGlass = GlassToSort(0)
                        Case GlassLocations.Center : RetGlass = GlassToSort(1)
                        Case GlassLocations.Top : RetGlass = GlassToSort(2)
                    End Select
                End If
            ' This type is ranked by StartY but only resolves when it has exactly three panes. Any
            ' other count returns Nothing.
            Case ProductTypes.HorizontalPairConsolidated
                If GlassToSort.Length = 3 Then
                    Select Case TargetLocation
                        Case GlassLocations.Bottom : RetGlass = GlassToSort(0)
                        Case GlassLocations.Center : RetGlass = GlassToSort(1)
                        Case GlassLocations.Top : RetGlass = GlassToSort(2)
                    End Select
                End If
            Case ProductTypes.Circle, ProductTypes.DoublePocket, ProductTypes.DoublePocketConsolidated, ProductTypes.FullCircle, ProductTypes.HalfCircle, ProductTypes.HorizontalPair, ProductTypes.HorizontalPairWithMullion, ProductTypes.HorizontalSlider, ProductTypes.HorizontalSliderWithMullion, ProductTypes.LeftCircle, ProductTypes.QuarterCircle, ProductTypes.SingleHung, ProductTypes.TriPleHorizontalPairConsolidated, ProductTypes.DoubleCasement, ProductTypes.DoubleCasementWithMullion, ProductTypes.DoubleCasementConsolidated, ProductTypes.DoubleAwning, ProductTypes.DoubleSlider, ProductTypes.DoublePicture
                If GlassToSort.Length = 2 Then
                    Select Case TargetLocation
                        Case GlassLocations.Left : RetGlass = GlassToSort(0)
                        Case GlassLocations.Right : RetGlass = GlassToSort(1)
                    End Select
                End If
            Case ProductTypes.Awning, ProductTypes.AwningWithLite, ProductTypes.FullOctagon, ProductTypes.HalfOctagon, ProductTypes.HorizontalPairPocket, ProductTypes.LeftOctagon, ProductTypes.LeftTrapezoid, ProductTypes.QuarterOctagon, ProductTypes.Tilt, ProductTypes.TriPleHorizontalPair, ProductTypes.TripleCasement, ProductTypes.TripleSlider
                If GlassToSort.Length = 3 Then
                    Select Case TargetLocation
                        Case GlassLocations.Left : RetGlass = GlassToSort(0)
                        Case GlassLocations.Center : RetGlass = GlassToSort(1)
                        Case GlassLocations.Right : RetGlass = GlassToSort(2)
                    End Select
                End If
            Case ProductTypes.Trapezoid, ProductTypes.Trapezoid90, ProductTypes.TriPleHorizontalPairPocket, ProductTypes.TriPleHungPocket, ProductTypes.QuadCasement, ProductTypes.QuadCasementWithMullion, ProductTypes.QuadCasementConsolidated, ProductTypes.QuadSlider, ProductTypes.QuadPocket, ProductTypes.QuadPocketConsolidated, ProductTypes.QuadHorizontalPair, ProductTypes.QuadPicture
                If GlassToSort.Length = 4 Then
                    Select Case TargetLocation
                        Case GlassLocations.Left : RetGlass = GlassToSort(0)
                        Case GlassLocations.LeftCenter : RetGlass = GlassToSort(1)
                        Case GlassLocations.RightCenter : RetGlass = GlassToSort(2)
                        Case GlassLocations.Right : RetGlass = GlassToSort(3)
                    End Select
                End If
        End Select

        ' Every unresolved lookup after the early return logs a warning with the window and the
        ' requested location, then returns Nothing.
        If RetGlass Is Nothing Then
            Dim AttributeList(1) As StatusReportingHelpers.StandardTextAttribute
            AttributeList(0) = New StatusReportingHelpers.StandardTextAttribute("Window", window.ShortDescription)
            AttributeList(1) = New StatusReportingHelpers.StandardTextAttribute("Location", TargetLocation.ToString)

            StatusLogging.WriteSimpleLogMessage("Could not find glass object at specified location for specified window.",
                                                StatusReportingHelpers.GenerateTextBlockFromStandardAttributes(AttributeList),
                                                StatusErrorLevels.Warning)
        End If

        Return RetGlass

    End Function

    ''' <summary>
    ''' Returns the Glass that best corresponds to the physical location of the provided sub-unit.
    ''' </summary>
    ''' <param name="SourceSubUnit"></param>
    ''' <param name="SourceWindow"></param>
    ''' <returns></returns>
    ''' <remarks>The function does not use the sub-unit name to make its determination.  Rather, it attempts
    ''' to examine the physical location of the sub-unit and determines the appropriate glass based
    ''' on the type of main unit.  This is necessary because the sub-unit names on older orders may
    ''' not correspond to their physical location when interpreting the main frame of the product.  For
    ''' example, in older orders, the "Bottom Glass" sub-unit did not necessarily represent the "Bottom"
    ''' sliding opening on a pocket door unit.  This function will return the appropriate glass object
    ''' regardless of the age of the order.</remarks>
    Public Shared Function FindGlassForSubUnit(ByVal SourceSubUnit As AWindow, ByVal SourceWindow As AWindow) As Glass

        Dim RetGlass As Glass = Nothing

        If SourceSubUnit IsNot Nothing AndAlso SourceWindow IsNot Nothing Then

            ' Only glass sub-units are resolved, so any other sub-unit type returns Nothing.
            Select Case SourceSubUnit.SubUnitType

                Case SubUnitTypes.GlassSubUnitType
                    Select Case SourceSubUnit.SubUnitName
                        ' Named sub-units are resolved against SourceWindow's own panes by
                        ' position, not against the main unit found in the fallback below.
                        Case "Left Glass" : RetGlass = GetGlassFromLocation(SourceWindow, GlassLocations.Left)
                        Case "Right Glass" : RetGlass = GetGlassFromLocation(SourceWindow, GlassLocations.Right)
                        Case "Left Center Glass" : RetGlass = GetGlassFromLocation(SourceWindow, GlassLocations.LeftCenter)
                        Case "Right Center Glass" : RetGlass = GetGlassFromLocation(SourceWindow, GlassLocations.RightCenter)
                        Case "Center Glass" : RetGlass = GetGlassFromLocation(SourceWindow, GlassLocations.Center)
                        Case "Upper Glass" : RetGlass = GetGlassFromLocation(SourceWindow, GlassLocations.Top)
                        Case "Lower Glass" : RetGlass = GetGlassFromLocation(SourceWindow, GlassLocations.Bottom)
                        ' Names outside the fixed list fall back to position in the tree. The
                        ' sub-unit's index among the main unit's glass sub-units is used as an
                        ' index into the main unit's glass list. This only gives the right pane if
                        ' both lists are in the same order.
                        Case Else

                            Dim curIndex As Integer
                            Dim Unit As AWindow, MainUnit As AWindow
                            MainUnit = SharedLibrary.GetMainWindow(SourceWindow)
                            curIndex = -1
                            ' GetAllSubUnits walks the tree depth-first with the parent first, so
                            ' this order defines curIndex. Changing that traversal changes which
                            ' pane each sub-unit receives.
                            For Each Unit In SharedLibrary.GetAllSubUnits(MainUnit, SubUnitTypes.GlassSubUnitType)
                                curIndex += 1
                                ' The comparison is by reference, so SourceSubUnit must be the
                                ' same object found in the main unit's tree, not an equal copy.
                                If (Unit Is SourceSubUnit) _
                                AndAlso (MainUnit.glass.Count > curIndex) Then
                                    RetGlass = MainUnit.glass(curIndex)
                                    Exit For
                                End If
                            Next

                            ' If no indexed match is found, the first pane of SourceWindow is used
                            ' instead of the main unit's. Nothing is returned only when
                            ' SourceWindow has no glass at all.
                            If RetGlass Is Nothing AndAlso SourceWindow.glass.Count > 0 Then
                                RetGlass = SourceWindow.glass(0)
                            End If

                    End Select

            End Select

        End If

        Return RetGlass

    End Function

    ''' <summary>
    ''' Takes the information about a glass and updates its associated sub-unit to reflect those values.
    ''' </summary>
    ''' <param name="SourceSubUnit"></param>
    ''' <param name="SourceGlass"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdateSubUnitFromGlass(ByVal SourceSubUnit As AWindow, ByVal SourceGlass As Glass)

        If SourceGlass IsNot Nothing AndAlso SourceSubUnit IsNot Nothing Then

            Select Case SourceSubUnit.SubUnitType
                Case SubUnitTypes.GlassSubUnitType
                    ' Clearing before adding leaves the sub-unit holding exactly one glass, the
                    ' supplied object.
                    SourceSubUnit.glass.Clear()
                    SourceSubUnit.glass.Add(SourceGlass)

                    ' Either dimension may be missing from the sub-unit, and a missing one is
                    ' simply skipped. Values that are set are marked as answered by the system.
                    Dim Width As Dimension = SourceSubUnit.Dimensions("Glass Width")
                    Dim Height As Dimension = SourceSubUnit.Dimensions("Glass Height")
                    If Width IsNot Nothing Then Width.SetValueAndAnsweredBy(SourceGlass.Width, AnsweredBy.System)
                    If Height IsNot Nothing Then Height.SetValueAndAnsweredBy(SourceGlass.Height, AnsweredBy.System)

                    SourceSubUnit.StartX = SourceGlass.StartX
                    SourceSubUnit.StartY = SourceGlass.StartY
                    SourceSubUnit.Facing = SourceGlass.GlassFacing


                    ' A GlassShape of 0 keeps the sub-unit's current shape. The shape is only
                    ' assigned when it actually differs.
                    If SourceGlass.GlassShape <> 0 AndAlso SourceGlass.GlassShape <> SourceSubUnit.Shape Then
                        SourceSubUnit.Shape = SourceGlass.GlassShape
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Takes the information about the glasses of the main unit and updates the associated 
    ''' glass sub-units to reflect those values.
    ''' </summary>
    ''' <param name="sourceUnit">The unit that is being updated.</param>
    ''' <param name="mainUnit">The main unit to which the glass belongs.</param>
    ''' <remarks></remarks>
    Public Shared Sub UpdateSubUnitFromGlass(ByVal sourceUnit As AWindow, ByVal mainUnit As AWindow)

        ' Only glass sub-units whose parent is not itself a glass sub-unit are updated. Glass
        ' sub-units nested inside another glass sub-unit keep their values.
        If sourceUnit.SubUnitType = SubUnitTypes.GlassSubUnitType AndAlso sourceUnit.ParentWindow IsNot Nothing AndAlso sourceUnit.ParentWindow.SubUnitType <> SubUnitTypes.GlassSubUnitType Then
            Dim associatedGlass As Glass = FindGlassForSubUnit(sourceUnit, mainUnit)

            If associatedGlass IsNot Nothing Then
                UpdateSubUnitFromGlass(sourceUnit, associatedGlass)
            End If
        End If


        ' The recursion runs for every child whether or not this unit was updated, so the whole
        ' tree below sourceUnit is visited.
        For Each Unit As AWindow In sourceUnit.SubUnits
            UpdateSubUnitFromGlass(Unit, mainUnit)
        Next
    End Sub


    ''' <summary>
    ''' Generates a GeneralShapeParametric representation of a supplied Glass object.
    ''' </summary>
    ''' <param name="SourceGlass"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GenerateADPFromGlass(ByVal SourceGlass As Glass) As AAdvacnedDrawingParametric

        Dim Ret As New GeneralShapeParametric
        ' Only Line and Radius segments become components, and any other segment type is dropped
        ' from the outline.
        For Each Seg As ISegment In SourceGlass.GlassSegments
            Select Case Seg.SegmentType
                Case SegmentTypes.Line
                    Ret.Components.Add(New LineComponent(DirectCast(Seg, WeltaRia.LineSegment)))
                Case SegmentTypes.Radius
                    Ret.Components.Add(New RadiusComponent(DirectCast(Seg, RadiusSegment), True))
            End Select
        Next

        ' Overlaps are removed before the clockwise sort and simplification. Locations are then
        ' assigned to the final component set, and properties are recalculated last so they
        ' reflect that set.
        Ret.RemoveOverlappingComponents()
        Ret.SortComponentsClockwise()
        Ret.SimplifyComponents()

        DrawingHelpers.AssignGenericComponentLocations(Ret.Components.ToArray)
        Ret.RecalcuatePropertiesFromComponents()

        Return Ret

    End Function
    ''' <summary>
    ''' Converts the supplied WindowType to a GeneralShapeType
    ''' </summary>
    ''' <param name="SourceShape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGeneralShape(ByVal SourceShape As WindowTypes) As GeneralShapeTypes

        Return WindowTypesStatic.GetGeneralShape(SourceShape)

    End Function

    ''' <summary>
    ''' Converts the supplied window's shape to a GeneralShapeType
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGeneralShape(ByVal SourceWindow As AWindow) As GeneralShapeTypes

        Return GetGeneralShape(SourceWindow.WindowType)

    End Function

    ''' <summary>
    ''' Converts the supplied windowset's shape to a GeneralShapeType
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGeneralShape(ByVal SourceWindowset As AWindowset) As GeneralShapeTypes

        ' A windowset's general shape comes from its Shape property, while a window's comes from
        ' its WindowType.
        Return GetGeneralShape(SourceWindowset.Shape)

    End Function


    ''' <summary>
    ''' Sets the supplied item to the source hashtable.
    ''' </summary>
    ''' <param name="SourcePropertyBag"></param>
    ''' <param name="ItemKey"></param>
    ''' <param name="ItemValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetPropertyBagItem(ByVal SourcePropertyBag As Hashtable, ByVal ItemKey As Object, ByVal ItemValue As Object)

        ' Hashtable.Add throws on a duplicate key, so an existing key is overwritten through the
        ' indexer instead.
        If SourcePropertyBag.ContainsKey(ItemKey) Then
            SourcePropertyBag(ItemKey) = ItemValue
        Else
            SourcePropertyBag.Add(ItemKey, ItemValue)
        End If

    End Sub

    ''' <summary>
    ''' Sets the supplied item to the source AWindow.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="ItemKey"></param>
    ''' <param name="ItemValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetPropertyBagItem(ByVal SourceWindow As AWindow, ByVal ItemKey As Object, ByVal ItemValue As Object)

        ' When the window has no property bag, the value is silently not stored.
        If Not IsNothing(SourceWindow.PropertyBag) Then
            SetPropertyBagItem(SourceWindow.PropertyBag, ItemKey, ItemValue)
        End If

    End Sub

    ''' <summary>
    ''' Sets the supplied item to the source AWindowset.
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="ItemKey"></param>
    ''' <param name="ItemValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetPropertyBagItem(ByVal SourceWindowset As AWindowset, ByVal ItemKey As Object, ByVal ItemValue As Object)

        If Not IsNothing(SourceWindowset.PropertyBag) Then
            SetPropertyBagItem(SourceWindowset.PropertyBag, ItemKey, ItemValue)
        End If

    End Sub

    ''' <summary>
    ''' Sets the supplied item to the source AWindowGroup.
    ''' </summary>
    ''' <param name="SourceWindowGroup"></param>
    ''' <param name="ItemKey"></param>
    ''' <param name="ItemValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetPropertyBagItem(ByVal SourceWindowGroup As AWindowGroup, ByVal ItemKey As Object, ByVal ItemValue As Object)

        If Not IsNothing(SourceWindowGroup.PropertyBag) Then
            SetPropertyBagItem(SourceWindowGroup.PropertyBag, ItemKey, ItemValue)
        End If

    End Sub


    ''' <summary>
    ''' Gets the supplied item from the source hashtable.
    ''' </summary>
    ''' <param name="SourcePropertyBag"></param>
    ''' <param name="ItemKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPropertyBagItem(ByVal SourcePropertyBag As Hashtable, ByVal ItemKey As Object) As Object

        Dim RetVal As Object
        ' The Hashtable indexer returns Nothing for a missing key, so a missing key and a stored
        ' Nothing cannot be told apart.
        RetVal = SourcePropertyBag(ItemKey)
        If Not IsNothing(RetVal) Then
            Return RetVal
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Gets the supplied item from the source AWindow.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="ItemKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPropertyBagItem(ByVal SourceWindow As AWindow, ByVal ItemKey As Object) As Object

        If Not IsNothing(SourceWindow.PropertyBag) Then
            Return GetPropertyBagItem(SourceWindow.PropertyBag, ItemKey)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Gets the supplied item from the source AWindowset.
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="ItemKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPropertyBagItem(ByVal SourceWindowset As AWindowset, ByVal ItemKey As Object) As Object

        If Not IsNothing(SourceWindowset.PropertyBag) Then
            Return GetPropertyBagItem(SourceWindowset.PropertyBag, ItemKey)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Gets the supplied item from the source hashtable as a boolean.
    ''' </summary>
    ''' <param name="SourcePropertyBag"></param>
    ''' <param name="ItemKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPropertyBagFlag(ByVal SourcePropertyBag As Hashtable, ByVal ItemKey As Object) As Boolean

        Dim RetVal As Object
        RetVal = GetPropertyBagItem(SourcePropertyBag, ItemKey)
        ' The stored value must be an actual Boolean. Any other type, such as the string "True",
        ' reads as False, and so does a missing key.
        If Not IsNothing(RetVal) AndAlso RetVal.GetType Is GetType(System.Boolean) Then
            Return CBool(RetVal)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Gets the supplied item from the source AWindow as a boolean.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="ItemKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPropertyBagFlag(ByVal SourceWindow As AWindow, ByVal ItemKey As Object) As Boolean

        If Not IsNothing(SourceWindow.PropertyBag) Then
            Return GetPropertyBagFlag(SourceWindow.PropertyBag, ItemKey)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Gets the supplied item from the source AWindowset as a boolean.
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="ItemKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPropertyBagFlag(ByVal SourceWindowset As AWindowset, ByVal ItemKey As Object) As Boolean

        If Not IsNothing(SourceWindowset.PropertyBag) Then
            Return GetPropertyBagFlag(SourceWindowset.PropertyBag, ItemKey)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Gets a custom property for the supplied window using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="PropertyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomProperty(ByVal SourceWindow As AWindow, ByVal PropertyName As String) As Object

        ' Keys are prefixed with the owner's ID so several owners can share one bag. For example,
        ' ID 12 and name "Color" give the key "12CustomPropertyColor".
        Return GetPropertyBagItem(SourceWindow.PropertyBag, SourceWindow.ID.ToString & "CustomProperty" & PropertyName)

    End Function

    ''' <summary>
    ''' Gets a custom property for the supplied windowset using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="PropertyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomProperty(ByVal SourceWindowset As AWindowset, ByVal PropertyName As String) As Object

        Return GetPropertyBagItem(SourceWindowset.PropertyBag, SourceWindowset.ID.ToString & "CustomProperty" & PropertyName)

    End Function

    ''' <summary>
    ''' Gets a custom property for the supplied window group using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceWindowGroup"></param>
    ''' <param name="PropertyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomProperty(ByVal SourceWindowGroup As AWindowGroup, ByVal PropertyName As String) As Object

        Return GetPropertyBagItem(SourceWindowGroup.PropertyBag, SourceWindowGroup.ID.ToString & "CustomProperty" & PropertyName)

    End Function

    ''' <summary>
    ''' Gets a custom property for the supplied grille app using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceGrilleApp"></param>
    ''' <param name="PropertyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomProperty(ByVal SourceGrilleApp As AGrilleApp, ByVal PropertyName As String) As Object

        Return GetPropertyBagItem(SourceGrilleApp.PropertyBag, SourceGrilleApp.ID.ToString & "CustomProperty" & PropertyName)

    End Function

    ''' <summary>
    ''' Gets a custom property for the supplied grille pattern using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceGrillePattern"></param>
    ''' <param name="PropertyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String) As Object

        Return GetPropertyBagItem(SourceGrillePattern.PropertyBag, SourceGrillePattern.ID.ToString & "CustomProperty" & PropertyName)

    End Function

    ''' <summary>
    ''' Gets a custom property for the supplied grille engine using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceGrilleEngine"></param>
    ''' <param name="PropertyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomProperty(ByVal SourceGrilleEngine As AGrilleEngine, ByVal PropertyName As String) As Object

        ' The grille engine key has no ID prefix. Every engine writing to the same bag shares one
        ' key per property name.
        Return GetPropertyBagItem(SourceGrilleEngine.PropertyBag, "GrilleEngineCustomProperty" & PropertyName)

    End Function

    ''' <summary>
    ''' Sets a custom property in the supplied window using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="PropertyName"></param>
    ''' <param name="PropertyValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCustomProperty(ByVal SourceWindow As AWindow, ByVal PropertyName As String, ByVal PropertyValue As Object)

        SetPropertyBagItem(SourceWindow, SourceWindow.ID.ToString & "CustomProperty" & PropertyName, PropertyValue)

    End Sub

    ''' <summary>
    ''' Sets a custom property in the supplied windowset using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="PropertyName"></param>
    ''' <param name="PropertyValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCustomProperty(ByVal SourceWindowset As AWindowset, ByVal PropertyName As String, ByVal PropertyValue As Object)

        SetPropertyBagItem(SourceWindowset, SourceWindowset.ID.ToString & "CustomProperty" & PropertyName, PropertyValue)

    End Sub

    ''' <summary>
    ''' Sets a custom property in the supplied window group using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceWindowGroup"></param>
    ''' <param name="PropertyName"></param>
    ''' <param name="PropertyValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCustomProperty(ByVal SourceWindowGroup As AWindowGroup, ByVal PropertyName As String, ByVal PropertyValue As Object)

        SetPropertyBagItem(SourceWindowGroup, SourceWindowGroup.ID.ToString & "CustomProperty" & PropertyName, PropertyValue)

    End Sub

    ''' <summary>
    ''' Sets a custom property in the supplied grillapp using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceGrilleApp"></param>
    ''' <param name="PropertyName"></param>
    ''' <param name="PropertyValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCustomProperty(ByVal SourceGrilleApp As AGrilleApp, ByVal PropertyName As String, ByVal PropertyValue As Object)

        SetPropertyBagItem(SourceGrilleApp.PropertyBag, SourceGrilleApp.ID.ToString & "CustomProperty" & PropertyName, PropertyValue)

    End Sub

    ''' <summary>
    ''' Sets a custom property in the supplied grille pattern using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceGrillePattern"></param>
    ''' <param name="PropertyName"></param>
    ''' <param name="PropertyValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCustomProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String, ByVal PropertyValue As Object)

        SetPropertyBagItem(SourceGrillePattern.PropertyBag, SourceGrillePattern.ID.ToString & "CustomProperty" & PropertyName, PropertyValue)

    End Sub

    ''' <summary>
    ''' Sets a custom property to a grille engine using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceGrilleEngine"></param>
    ''' <param name="PropertyName"></param>
    ''' <param name="PropertyValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCustomProperty(ByVal SourceGrilleEngine As AGrilleEngine, ByVal PropertyName As String, ByVal PropertyValue As Object)

        SetPropertyBagItem(SourceGrilleEngine.PropertyBag, "GrilleEngineCustomProperty" & PropertyName, PropertyValue)

    End Sub


    ''' <summary>
    ''' Sets a custom property to a window using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="PropertyName"></param>
    ''' <param name="PropertyValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCustomWindowProperty(ByVal SourceWindow As AWindow, ByVal PropertyName As String, ByVal PropertyValue As Object)

        ' This builds the same key as SetCustomProperty for a window, so values set by either
        ' method are read by either getter.
        SetPropertyBagItem(SourceWindow, SourceWindow.ID.ToString & "CustomProperty" & PropertyName, PropertyValue)

    End Sub

    ''' <summary>
    ''' Sets a custom property to a grille pattern using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceGrillePattern"></param>
    ''' <param name="PropertyName"></param>
    ''' <param name="PropertyValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCustomGrillePatternProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String, ByVal PropertyValue As Object)

        SetPropertyBagItem(SourceGrillePattern.PropertyBag, SourceGrillePattern.ID.ToString & "CustomProperty" & PropertyName, PropertyValue)

    End Sub


    ''' <summary>
    ''' Gets a custom property from a window using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="PropertyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomWindowProperty(ByVal SourceWindow As AWindow, ByVal PropertyName As String) As Object

        ' Unlike GetCustomProperty, this returns Nothing when the window has no property bag.
        If Not IsNothing(SourceWindow.PropertyBag) Then
            Dim RetVal As Object
            RetVal = SourceWindow.PropertyBag(SourceWindow.ID.ToString & "CustomProperty" & PropertyName)
            If Not IsNothing(RetVal) Then
                Return RetVal
            End If
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Gets a custom property from a grille pattern using the approved PaxPak convention.
    ''' </summary>
    ''' <param name="SourceGrillePattern"></param>
    ''' <param name="PropertyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomGrillePatternProperty(ByVal SourceGrillePattern As AGrillePattern, ByVal PropertyName As String) As Object

        If Not IsNothing(SourceGrillePattern.PropertyBag) Then
            Dim RetVal As Object
            RetVal = SourceGrillePattern.PropertyBag(SourceGrillePattern.ID.ToString & "CustomProperty" & PropertyName)
            If Not IsNothing(RetVal) Then
                Return RetVal
            End If
        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' The value is stored under a key that includes the window's ID. If the ID changes, the cached
    ''' value is no longer found by TryGetDrawingInfoCache or ClearDrawingInfoCache.
    ''' </summary>
    Public Shared Sub SetWindowDrawingInfoCache(ByVal sourceWindow As AWindow, ByVal drawingInfo As DrawingInformation)
        SetCustomWindowProperty(sourceWindow, DRAWING_INFO_PBAG_KEY, drawingInfo)
    End Sub

    ''' <summary>
    ''' Attempts to retrieve a cached DrawingInformation for the supplied sourcewindow.  
    ''' </summary>
    ''' <param name="sourceWindow">The window for which to retrieve a cached copy of the DrawingInformation that was previously cached with <see cref="SetWindowDrawingInfoCache"/>.</param>
    ''' <param name="outInfo">
    ''' <para>The cached DrawingInformation for <paramref name="sourceWindow"/>, if it was successfully retrieved.</para>
    ''' <para>If no value was previously cached for <paramref name="sourceWindow"/>, this parameter is left unchanged.</para>
    ''' </param>
    ''' <returns>True if the DrawingInformation was successfully retrieved and <paramref name="outInfo"/> was populated, false if the DrawingInfo value was not previously cached.</returns>
    Public Shared Function TryGetDrawingInfoCache(ByVal sourceWindow As AWindow, ByRef outInfo As DrawingInformation) As Boolean
        Dim cachedInfoValue As Object

        cachedInfoValue = GetCustomWindowProperty(sourceWindow, DRAWING_INFO_PBAG_KEY)

        ' The type test is exact, so an instance of a class derived from DrawingInformation is
        ' reported as not cached.
        If cachedInfoValue IsNot Nothing AndAlso cachedInfoValue.GetType Is GetType(DrawingInformation) Then
            outInfo = DirectCast(cachedInfoValue, DrawingInformation)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes a cached DrawingInformation previously stored in the supplied sourceWindow's PropertyBag.
    ''' </summary>
    ''' <param name="sourceWindow">The window from which to remove a cached DrawingInformation value.</param>
    ''' <remarks></remarks>
    Public Shared Sub ClearDrawingInfoCache(ByVal sourceWindow As AWindow)
        ' This key must match the one SetCustomWindowProperty builds, which is ID, then
        ' "CustomProperty", then the name. Otherwise the cached value would not be found and would
        ' stay in the bag.
        Dim pbagKey As String = String.Format("{0}CustomProperty{1}", sourceWindow.ID.ToString, DRAWING_INFO_PBAG_KEY)

        If sourceWindow.PropertyBag.ContainsKey(pbagKey) Then
            sourceWindow.PropertyBag.Remove(pbagKey)
        End If
    End Sub

    ''' <summary>
    ''' A recursive function that returns all subunits of the TargetType found as descendents of the source window.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="TargetType"></param>
    ''' <returns></returns>
    ''' <remarks>Note that the returned list will include the source window itself if it's type matches the target.</remarks>
    Public Shared Function GetAllSubUnits(ByVal SourceWindow As AWindow, ByVal TargetType As SubUnitTypes) As SubUnitList

        Dim RetList As New SubUnitList

        ' The source window itself is included first when its type matches, and its descendants
        ' follow in depth-first order.
        If SourceWindow.SubUnitType = TargetType Then RetList.Add(SourceWindow)

        For Each Unit As AWindow In SourceWindow.SubUnits
            RetList.AddRange(GetAllSubUnits(Unit, TargetType))
        Next

        Return RetList

    End Function


    Public Shared Function GetTipToTipType(ByVal TipToTipName As String) As TipToTipTypes

        ' Only these exact names are recognised. Any other name, including Nothing, maps to Empty.
        ' "Call Size" maps to GrilleCallSize.
        Select Case TipToTipName
            Case "Brickmould" : Return TipToTipTypes.Brickmould
            Case "Rough Opening" : Return TipToTipTypes.RoughOpening
            Case "Glass" : Return TipToTipTypes.Glass
            Case "Masonry" : Return TipToTipTypes.Masonry
            Case "Inside Jamb" : Return TipToTipTypes.InsideJamb
            Case "Custom1" : Return TipToTipTypes.Custom1
            Case "Custom2" : Return TipToTipTypes.Custom2
            Case "Call Size" : Return TipToTipTypes.GrilleCallSize
            Case Else : Return TipToTipTypes.Empty
        End Select

    End Function


    Public Shared Function GetTipToTipType(ByVal SourceWindowset As AWindowset) As TipToTipTypes

        ' The windowset is resolved through its Dimensions rather than by a name.
        Return GetTipToTipType(SourceWindowset.Dimensions)

    End Function


#End Region

End Class
