' Selects dimension anchor points and detects cross-section details for the drawing logic.
' GetHeightDimensionPoint reduces line components, or radius components when there are no line
' components, to one extreme corner point for a vertical dimension. Cross-section detection for
' the listed stile-and-rail door product types builds detection lines perpendicular to the
' components of certain sub-units. Each line is intersected with every ADP found in the window
' tree, and the line records the sub-units it crosses, ordered by distance from its start point.
' CrossSectionDetailsEqual compares two details by sub-unit types, question answers and detection
' direction, and GetUniqueCrossSectionDetails uses it to drop repeats.
Imports ZALDETIA.CommonLibrary.GeneralMath

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary


#Region "   dimensioning helper functions"

    ''' <summary>
    ''' Each component contributes one candidate: its start, mid and end points go to the
    ''' DrawingHelpers function chosen by the dimension side (Right or the other side) and by
    ''' pointLocation. The candidates are then ordered to pick a single point.
    ''' </summary>
    Private Function GetHeightDimensionPoint( _
                                             ByVal lineComponents As IList(Of LineComponent), _
                                             ByVal radiusComponents As IList(Of RadiusComponent), _
                                             ByVal lineLocation As VerticalDimensionLocations, _
                                             ByVal pointLocation As DimensionLineMeasurementPointLocation _
                                            ) As PointD
        ' Stays PointD.Empty when no candidate is produced, for example when both lists are empty,
        ' or when there are no line components and every radius orientation falls outside the two
        ' Case groups below.
        Dim pointToReturn As PointD = PointD.Empty
        Dim pointList As New List(Of PointD)
        For Each lc As IComponent In lineComponents
            Dim lcpoints As PointD() = { _
                                       lc.StartPoint, _
                                       lc.MidPoint, _
                                       lc.EndPoint _
                                        }
            If lineLocation = VerticalDimensionLocations.Right Then
                If pointLocation = DimensionLineMeasurementPointLocation.Lowest Then
                    pointList.Add(SharedLibrary.DrawingHelpers.GetBottomRightPoint(lcpoints.ToArray))
                Else
                    pointList.Add(SharedLibrary.DrawingHelpers.GetTopRightPoint(lcpoints.ToArray))
                End If
            Else
                If pointLocation = DimensionLineMeasurementPointLocation.Lowest Then
                    pointList.Add(SharedLibrary.DrawingHelpers.GetBottomLeftPoint(lcpoints.ToArray))
                Else
                    pointList.Add(SharedLibrary.DrawingHelpers.GetTopLeftPoint(lcpoints.ToArray))
                End If
            End If
        Next
        ' Radius components are used only as a fallback. Once any line component exists they are
        ' ignored, even if an arc reaches further.
        If pointList.Count = 0 Then
            For Each rc As RadiusComponent In radiusComponents
                Dim rcPoints As PointD() = {rc.StartPoint, _
                                        rc.MidPoint, _
                                        rc.EndPoint _
                                         }
                Select Case rc.GetRadiusLineOrientation
                    ' The left-facing group sends Lowest to the bottom helper and any other
                    ' pointLocation to the top helper.
                    Case RadiusComponent.RadiusComponentOrientations.Left, _
                         RadiusComponent.RadiusComponentOrientations.LowerLeft, _
                         RadiusComponent.RadiusComponentOrientations.UpperLeft, _
                         RadiusComponent.RadiusComponentOrientations.TopLeft
                        If lineLocation = VerticalDimensionLocations.Right Then
                            If pointLocation = DimensionLineMeasurementPointLocation.Lowest Then
                                pointList.Add(SharedLibrary.DrawingHelpers.GetBottomRightPoint(rcPoints.ToArray))
                            Else
                                pointList.Add(SharedLibrary.DrawingHelpers.GetTopRightPoint(rcPoints.ToArray))
                            End If
                        Else
                            If pointLocation = DimensionLineMeasurementPointLocation.Lowest Then
                                pointList.Add(SharedLibrary.DrawingHelpers.GetBottomLeftPoint(rcPoints.ToArray))
                            Else
                                pointList.Add(SharedLibrary.DrawingHelpers.GetTopLeftPoint(rcPoints.ToArray))
                            End If
                        End If

                    ' This group tests Highest instead, so any pointLocation other than Highest
                    ' goes to the bottom helper. The eight listed orientations are the only ones
                    ' that add a candidate.
                    Case RadiusComponent.RadiusComponentOrientations.Up, _
                         RadiusComponent.RadiusComponentOrientations.UpperRight, _
                         RadiusComponent.RadiusComponentOrientations.TopRight, _
                         RadiusComponent.RadiusComponentOrientations.Top
                        If lineLocation = VerticalDimensionLocations.Right Then
                            If pointLocation = DimensionLineMeasurementPointLocation.Highest Then
                                pointList.Add(SharedLibrary.DrawingHelpers.GetTopRightPoint(rcPoints.ToArray))
                            Else
                                pointList.Add(SharedLibrary.DrawingHelpers.GetBottomRightPoint(rcPoints.ToArray))
                            End If
                        Else
                            If pointLocation = DimensionLineMeasurementPointLocation.Highest Then
                                pointList.Add(SharedLibrary.DrawingHelpers.GetTopLeftPoint(rcPoints.ToArray))
                            Else
                                pointList.Add(SharedLibrary.DrawingHelpers.GetBottomLeftPoint(rcPoints.ToArray))
                            End If
                        End If
                End Select
            Next
        End If
        ' A single candidate is returned as is, and no ordering is applied to it.
        If pointList.Count = 1 Then
            pointToReturn = pointList(0)
        ElseIf pointList.Count > 1 Then
            ' Y is the primary key and X only breaks ties that the comparer reports between Y
            ' values. For example, with Right and Lowest, the candidates (2,1), (7,1) and (4,3)
            ' sort with Y=1 first and the larger X first, which gives (7,1).
            Dim comparer As New DoubleComparer(0.002)
            If lineLocation = VerticalDimensionLocations.Right Then
                If pointLocation = DimensionLineMeasurementPointLocation.Lowest Then
                    pointToReturn = pointList.OrderBy(Function(p As PointD) p.Y, comparer) _
                                             .ThenByDescending(Function(p As PointD) p.X, comparer).First
                Else
                    pointToReturn = pointList.OrderByDescending(Function(p As PointD) p.Y, comparer) _
                                             .ThenByDescending(Function(p As PointD) p.X, comparer).First
                End If
            Else
                If pointLocation = DimensionLineMeasurementPointLocation.Lowest Then
                    pointToReturn = pointList.OrderBy(Function(p As PointD) p.Y, comparer) _
                                             .ThenBy(Function(p As PointD) p.X, comparer).First
                Else
                    pointToReturn = pointList.OrderByDescending(Function(p As PointD) p.Y, comparer) _
                                             .ThenBy(Function(p As PointD) p.X, comparer).First
                End If
            End If
        End If
        Return pointToReturn
    End Function

#End Region

#Region "   Crosss section detail detection"
    ''' <summary>
    ''' Returns True only when all of these hold: the sub-unit has exactly one glass and an
    ''' AAdvacnedDrawingParametric ADP; exactly one Bottom, Horizontal or Top component exists, and
    ''' it is a line level within 0.001; the main window has grille bars; and the glass's bars are
    ''' ClosedCell or WeldWire, plus at most one SolidWood. A glass with no SolidWood bar still
    ''' passes.
    ''' </summary>
    Private Function TdlValidToDimension(ByVal sourceGlassSubUnit As AWindow) As Boolean
        If sourceGlassSubUnit.glass.Count <> 1 Then Return False
        Dim ADP As AAdvacnedDrawingParametric = TryCast(sourceGlassSubUnit.ADP, AAdvacnedDrawingParametric)
        If ADP Is Nothing Then Return False
        Dim horizontalComponent As IComponent = Nothing
        For Each comp As IComponent In ADP.Components
            Select Case comp.ComponentLocation
                Case ComponentLocations.Bottom, ComponentLocations.Horizontal, ComponentLocations.Top
                    If comp.ComponentType <> ComponentTypes.Line Then Return False
                    If Not EqualWithinTolerance(comp.StartPoint.Y, comp.EndPoint.Y, 0.001) Then Return False
                    ' A second horizontal component rejects the sub-unit, so only a single
                    ' horizontal line qualifies.
                    If horizontalComponent IsNot Nothing Then Return False
                    horizontalComponent = comp
            End Select
        Next
        If horizontalComponent Is Nothing Then Return False
        Dim mainWindow As AWindow = SharedLibrary.GetMainWindow(sourceGlassSubUnit)
        If mainWindow.Grillepattern Is Nothing OrElse mainWindow.Grillepattern.GrilleBars.Count = 0 Then Return False
        Dim assocGrilleBar As New GrilleBarList
        ' Fills assocGrilleBar with the bars for the sole glass. The second list is created only
        ' to satisfy the call and is not read afterwards.
        GrilleBOMLogic.GetGrillesPerGlass(mainWindow, sourceGlassSubUnit.Glass(0), assocGrilleBar, New GrilleBarList)
        Dim biggestGrilleBar As GrilleBar = Nothing
        For Each grille As GrilleBar In assocGrilleBar
            Select Case grille.GrilleBarType
                Case GrilleBarTypes.ClosedCell, GrilleBarTypes.WeldWire
                    Continue For
                Case GrilleBarTypes.SolidWood
                    ' A second SolidWood bar rejects the sub-unit, and any grille type not listed
                    ' above rejects it too.
                    If biggestGrilleBar IsNot Nothing Then Return False
                    biggestGrilleBar = grille
                Case Else
                    Return False
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' The range check is inclusive: 200 and 299 return True, while 199 and 300 return False.
    ''' </summary>
    Protected Function DrawMeNumberIsDimensionDetail(ByVal section As DrawingSection) As Boolean
        If section.DrawMeNumber < 200 OrElse section.DrawMeNumber > 299 Then Return False
        Return True
    End Function


    ''' <summary>
    ''' Only the listed door product types produce details. Every other product type gets an empty
    ''' list, which derived classes can change by overriding.
    ''' </summary>
    Public Overridable Function GetCrossSectionDetails(ByVal SourceWindow As AWindow) As List(Of CrossSectionDetail)
        Dim returnValue As New List(Of CrossSectionDetail)
        Select Case SourceWindow.ProductType
            Case ProductTypes.ALLATOONADOOR, ProductTypes.IWSPSDNRDOOR, ProductTypes.IWSSDNRDOOR, ProductTypes.LRTDR6SNRDOOR, ProductTypes.MGSLDNRDOOR
                returnValue.AddRange(GetCrossSectionDetails_StileNRailDoor(SourceWindow))
        End Select
        Return returnValue
    End Function

    ''' <summary>
    ''' This list serves two purposes. It limits which crossed sub-units go into a detail's name and
    ''' type codes, and it limits which sub-units have their question answers compared when details
    ''' are deduplicated.
    ''' </summary>
    Public Overridable Function GetSubUnitTypeToDetect() As List(Of SubUnitTypes)
        Dim returnValue() As SubUnitTypes = {SubUnitTypes.StileNRail, _
                                             SubUnitTypes.GrilleBars, _
                                             SubUnitTypes.CustomGrilleBar, _
                                             SubUnitTypes.QuestionMenu, _
                                             SubUnitTypes.PressureBar, _
                                             SubUnitTypes.Panel, _
                                             SubUnitTypes.BirdScreen, _
                                             SubUnitTypes.ThinBlade _
                                            }
        Return New List(Of SubUnitTypes)(returnValue)
    End Function

    ''' <summary>
    ''' The checks run in order of cost: the sub-unit type sets, the sub-unit counts, the answers of
    ''' paired sub-units, and last the detection line's component type and direction. The first
    ''' mismatch returns False.
    ''' </summary>
    Public Overridable Function CrossSectionDetailsEqual(ByVal SourceDetail As CrossSectionDetail, ByVal CompairDetail As CrossSectionDetail, ByVal SubUnitTypeToCheck As List(Of SubUnitTypes)) As Boolean
        ' Matching counts plus containment in one direction is the test, so {A, A} against {A, B}
        ' passes this step.
        If SourceDetail.AssociatedSubUnitTypes.Count <> CompairDetail.AssociatedSubUnitTypes.Count Then Return False
        For Each sut As SubUnitTypes In SourceDetail.AssociatedSubUnitTypes
            If CompairDetail.AssociatedSubUnitTypes.Contains(sut) = False Then Return False
        Next
        If SourceDetail.AssociatedSubUnits.Count <> CompairDetail.AssociatedSubUnits.Count Then Return False
        For Each sw As AWindow In SourceDetail.AssociatedSubUnits
            ' Only sub-units whose type is in SubUnitTypeToCheck have their answers compared. Each
            ' one is checked against the compare sub-unit of the same type at the same position.
            If SubUnitTypeToCheck.Contains(sw.SubUnitType) Then
                For Each comparesw As AWindow In CompairDetail.AssociatedSubUnits
                    ' Sub-units are paired by the index IndexOf reports, which is the first
                    ' occurrence of that object in its list.
                    If sw.SubUnitType = comparesw.SubUnitType AndAlso SourceDetail.AssociatedSubUnits.IndexOf(sw) = CompairDetail.AssociatedSubUnits.IndexOf(comparesw) Then
                        For Each qg As QuestionGroup In sw.QuestionGroups
                            For Each q As Question In qg.Questions
                                ' Only the source sub-unit's questions are looked up. A question
                                ' that exists only on the compare sub-unit does not affect the
                                ' result, but a source question missing from the compare sub-unit
                                ' returns False.
                                Dim compareQ As Question = comparesw.QuestionGroups.FindQuestion(q.BackendName)
                                If compareQ Is Nothing Then Return False
                                ' Questions of any other type are not compared. Float values are
                                ' compared exactly, with no tolerance.
                                Select Case q.QuestionType
                                    Case QuestionTypes.StringCalc, QuestionTypes.StringText
                                        If q.CurrentStringValue <> compareQ.CurrentStringValue Then Return False
                                    Case QuestionTypes.FloatCalc, QuestionTypes.FloatText
                                        If q.CurrentFloatValue <> compareQ.CurrentFloatValue Then Return False
                                End Select
                            Next
                        Next
                    End If
                Next
            End If
        Next
        If SourceDetail.DetectionComponent.ComponentType <> CompairDetail.DetectionComponent.ComponentType Then Return False
        Dim CompVector1 As New VectorComponent : Dim compVector2 As New VectorComponent
        CompVector1.GenerateFromStartPointEndPoint(SourceDetail.DetectionComponent.StartPoint, SourceDetail.DetectionComponent.EndPoint)
        compVector2.GenerateFromStartPointEndPoint(CompairDetail.DetectionComponent.StartPoint, CompairDetail.DetectionComponent.EndPoint)
        ' Only the direction of the two detection lines is compared. Parallel lines at different
        ' positions or of different lengths count as equal.
        If Not Math.Abs(CompVector1.Direction - compVector2.Direction) < 0.0001 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Uses the same product type filter as GetCrossSectionDetails and returns an empty list for
    ''' other products.
    ''' </summary>
    Private Function GetCrossSectionDetectionLines(ByVal SourceWindow As AWindow) As List(Of IComponent)
        Dim returnValue As New List(Of IComponent)
        Select Case SourceWindow.ProductType
            Case ProductTypes.ALLATOONADOOR, ProductTypes.IWSPSDNRDOOR, ProductTypes.IWSSDNRDOOR, ProductTypes.LRTDR6SNRDOOR, ProductTypes.MGSLDNRDOOR
                returnValue.AddRange(GetCrossSectionDetectionLines_StileNRailDoor(SourceWindow))
        End Select
        Return returnValue
    End Function

    ''' <summary>
    ''' Creates one detail per detection line, so the result list lines up with the lines list even
    ''' when a line crosses nothing.
    ''' </summary>
    Private Function GetCrossSectionDetails_StileNRailDoor(ByVal SourceWindow As AWindow) As List(Of CrossSectionDetail)
        Dim returnValue As New List(Of CrossSectionDetail)
        Dim lines As List(Of IComponent) = GetCrossSectionDetectionLines_StileNRailDoor(SourceWindow)
        Dim ADPs As Dictionary(Of AAdvacnedDrawingParametric, AWindow) = GetAllPrimaryADPs(SourceWindow)
        Dim subUnitTypesToDetect As List(Of SubUnitTypes) = GetSubUnitTypeToDetect()
        ' IDs are sequential strings ("0", "1", ...) in the order the lines are produced.
        Dim counter As Integer = 0
        For Each l As IComponent In lines
            Dim intersectionPoints As New Dictionary(Of AAdvacnedDrawingParametric, List(Of PointD))
            Dim intersectionMeasurements As New Dictionary(Of Double, List(Of PointD))
            Dim intersectionMeasurementKeys As New List(Of Double)
            Dim detail As New CrossSectionDetail
            Dim detectionPoint As PointD
            If l.StartPoint.X < l.EndPoint.X Then
                detectionPoint = l.StartPoint
            Else
                detectionPoint = l.EndPoint
            End If
            detail.ID = counter.ToString
            detail.DetectionComponent = l
            For Each kvp As KeyValuePair(Of AAdvacnedDrawingParametric, AWindow) In ADPs
                ' Each line is tested against every component of each ADP. A sub-unit is attached
                ' to the detail only if at least one intersection point is found.
                Dim intersections As List(Of PointD) = l.GetIntersectionPoints(kvp.Key.Components.ToArray)
                If intersections.Count > 0 Then
                    detail.AssociatedSubUnits.Add(kvp.Value)
                    detail.AssociatedSubUnitTypes.Add(kvp.Value.SubUnitType)
                    intersectionPoints.Add(kvp.Key, New List(Of PointD))
                    For Each kvp2 As PointD In intersections
                        intersectionPoints(kvp.Key).Add(kvp2)
                        Dim vec As New VectorComponent
                        vec.GenerateFromStartPointEndPoint(l.StartPoint, kvp2)
                        ' The magnitude is the distance from the line's start point to the
                        ' intersection. The keys are also kept in a separate list because the
                        ' dictionary gives no sorted order. Distances that are exactly equal share
                        ' a key and its point list.
                        If intersectionMeasurementKeys.Contains(vec.Magnitude) = False Then intersectionMeasurementKeys.Add(vec.Magnitude)
                        If intersectionMeasurements.ContainsKey(vec.Magnitude) Then
                            If intersectionMeasurements(vec.Magnitude).Contains(kvp2) = False Then intersectionMeasurements(vec.Magnitude).Add(kvp2)
                        Else
                            intersectionMeasurements.Add(vec.Magnitude, New List(Of PointD))
                            intersectionMeasurements(vec.Magnitude).Add(kvp2)
                        End If
                    Next
                End If
            Next
            ' Sorting the distances orders the codes along the line. For example, a StileNRail hit
            ' at 1.2 and a Panel hit at 3.5 give a DetailTypeCode of "StileNRail - Panel".
            intersectionMeasurementKeys.Sort()
            For Each mk As Double In intersectionMeasurementKeys
                If intersectionMeasurements.ContainsKey(mk) Then
                    For Each intersect As PointD In intersectionMeasurements(mk)
                        For Each ip As KeyValuePair(Of AAdvacnedDrawingParametric, List(Of PointD)) In intersectionPoints
                            ' A point is named once for each ADP whose own hits contain it, and
                            ' only when that ADP's sub-unit type is in the detect list. A sub-unit
                            ' crossed at several distances therefore appears several times in the
                            ' codes.
                            If subUnitTypesToDetect.Contains(ADPs.Item(ip.Key).SubUnitType) AndAlso ip.Value.Contains(intersect) Then
                                If detail.DetailNameCode.Length > 0 Then
                                    detail.DetailNameCode &= " - "
                                End If
                                detail.DetailNameCode &= ADPs.Item(ip.Key).SubUnitName
                                If detail.DetailTypeCode.Length > 0 Then
                                    detail.DetailTypeCode &= " - "
                                End If
                                detail.DetailTypeCode &= ADPs.Item(ip.Key).SubUnitType.ToString
                            End If
                        Next
                    Next
                End If
            Next
            returnValue.Add(detail)
            counter += 1
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' Recurses through the whole sub-unit tree. Lines come only from Panel, PressureBar,
    ''' BirdScreen and ThinBlade sub-units that have an ADP, with one perpendicular component per
    ''' ADP component, and the recursion descends into sub-units of every type.
    ''' </summary>
    Private Function GetCrossSectionDetectionLines_StileNRailDoor(ByVal SourceWindow As AWindow) As List(Of IComponent)
        Dim returnValue As New List(Of IComponent)
        If IsNothing(SourceWindow.ADP) = False Then
            ' DirectCast throws InvalidCastException if the ADP is some other type, unlike the
            ' TryCast used in TdlValidToDimension.
            Dim ADP As AAdvacnedDrawingParametric = DirectCast(SourceWindow.ADP, AAdvacnedDrawingParametric)
            Select Case SourceWindow.SubUnitType
                Case SubUnitTypes.Panel, SubUnitTypes.PressureBar, SubUnitTypes.BirdScreen, SubUnitTypes.ThinBlade
                    For Each c As IComponent In ADP.Components
                        returnValue.Add(c.GetPerpendicularNormalComponent(2, 1))
                    Next
            End Select
        End If
        For Each sw As AWindow In SourceWindow.SubUnits
            returnValue.AddRange(GetCrossSectionDetectionLines_StileNRailDoor(sw))
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' Collects ADPs depth-first, mapping each ADP to the window that owns it. Dictionary.Add
    ''' throws ArgumentException if an equal ADP key is met twice in the tree.
    ''' </summary>
    Private Function GetAllPrimaryADPs(ByVal SourceWindow As AWindow) As Dictionary(Of AAdvacnedDrawingParametric, AWindow)
        Dim returnValue As New Dictionary(Of AAdvacnedDrawingParametric, AWindow)
        If IsNothing(SourceWindow.ADP) = False Then returnValue.Add(DirectCast(SourceWindow.ADP, AAdvacnedDrawingParametric), SourceWindow)
        For Each sw As AWindow In SourceWindow.SubUnits
            For Each kvp As KeyValuePair(Of AAdvacnedDrawingParametric, AWindow) In GetAllPrimaryADPs(sw)
                returnValue.Add(kvp.Key, kvp.Value)
            Next
        Next
        Return returnValue
    End Function

    Private Function GetUniqueCrossSectionDetails(ByVal DetailList As IEnumerable(Of CrossSectionDetail)) As CrossSectionDetail()
        Dim returnValue As New List(Of CrossSectionDetail)
        For Each detail As CrossSectionDetail In DetailList
            ' Here isUnique is set to True when an equal detail has already been kept, and only
            ' details without such a match are added. The first occurrence wins and the input
            ' order is kept.
            Dim isUnique As Boolean = False
            For Each csd As CrossSectionDetail In returnValue
                ' Every new detail is compared with every kept detail, passing the overridable
                ' GetSubUnitTypeToDetect list so that a derived class's types take effect.
                If CrossSectionDetailsEqual(detail, csd, GetSubUnitTypeToDetect) Then isUnique = True
            Next
            If isUnique = False Then returnValue.Add(detail)
        Next
        Return returnValue.ToArray
    End Function

    ''' <summary>
    ''' Prepares the shared prime container and then hands all drawing to
    ''' StandardCrossSectionedElevationDrawingLogic.
    ''' </summary>
    Public Overridable Sub CrossSectionedElevationDrawingLogic(ByVal SourceWindows() As AWindow,
                                              ByVal CommonPC As DorroTo.RenderControl.Primes.PrimeContainer,
                                              ByVal ds As DrawingSection)
        ' The container is cleared first so that primes from a previous drawing do not remain
        ' under the new elevation. The primes are also set as not selectable.
        CommonPC.ClearPrimes()
        CommonPC.Selectable = False
        StandardCrossSectionedElevationDrawingLogic(SourceWindows, CommonPC, ds)
    End Sub

#End Region

End Class
