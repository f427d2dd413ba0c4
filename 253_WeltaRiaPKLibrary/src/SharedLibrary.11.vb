' Adds helper routines to nested classes of SharedLibrary. QnAHelpers splits a door or sidelite
' dimension into door and sidelite variants, builds and looks up tip-to-tip display-only dimension
' names, and changes dimension visibility for a while. BayBowGWHelpers derives garden window
' transom counts and sums window and mull widths by location. DrawingHelpers resolves per-window
' drawing offsets through a cache and a long fallback search, computes line angles, loads DXF
' files into prime containers, and shifts, merges and generates line and arc primes. The only
' state carried between calls is the drawing-offset cache and the offset list that callers pass by
' reference into GetDrawingOffset. The list returned by SetVisiblitySaveOriginalVisibility is the
' input RestoreOriginalVisibility needs to undo the change.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports DorroTo.RenderControl

#End Region

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class QnAHelpers

        ''' <summary>
        ''' Members without explicit values take 0, 1 and 2 by position, while FrameCalls and
        ''' WidthHeightTipToTip are pinned to 6 and 7, so 3 to 5 have no name; inserting a member
        ''' above CallToFrameQA would renumber the first three.
        ''' </summary>
        Public Enum VendorWFOffsetTypes

            TableBased

            CutDownQA

            CallToFrameQA

            ' Members the PK libraries name (appended).
            FrameCalls = 6
            WidthHeightTipToTip = 7
        End Enum

        ''' <summary>
        ''' Marks one dimension of a window in a multi-wide door or sidelite windowset so door and
        ''' sidelite copies can be told apart. It returns early, changing nothing, when the
        ''' windowset is one wide, is not a door or sidelite, or the window lacks the dimension.
        ''' </summary>
        Public Shared Sub SplitDimensionByProductType(sourceWindowset As AWindowset, sourceWindow As AWindow, dimensionType As MeasurementTypes)
            'Can't get here with a multi-roated GW anyway, so if there's only one window in the windowset, exit
            If sourceWindowset.NumberWide <= 1 Then Return

            'If the window isn't a door, no dimension split necessary
            If Not sourceWindowset.ProductType.IsDoorOrSidelite Then Return

            'Look for the requested dimension - if it's not there, we don't have anything to do
            Dim sourceDimension = sourceWindow.Dimensions.FindByType(dimensionType)
            ' From here on the dimension is changed even if the window itself is neither door nor
            ' sidelite, because CommonDescriptor is set before the product-type switch.
            If sourceDimension Is Nothing Then Return

            'Set the dimension's CommonDescriptor to a value we can easily match on in various other places
            sourceDimension.CommonDescriptor = sourceDimension.BackendName & sourceWindow.ProductType.ToString()

            'Depending on unit subtype, set properties and enforce order - sidelites appear in their natural current order (after), doors appear first
            Select Case True
                ' Select Case True runs the first case whose test is True. Names are built from
                ' OriginalDisplayName rather than DisplayName, so calling this again gives the
                ' same name instead of stacking prefixes.
                Case sourceWindow.ProductType.IsSidelite()
                    sourceDimension.DisplayName = "Sidelite " & sourceDimension.OriginalDisplayName
                Case sourceWindow.ProductType.IsDoor()
                    ' Order is taken from OriginalOrder minus one, not from the current Order, so
                    ' repeated calls leave it one below the original; e.g. an original order of 5
                    ' gives 4, placing the door entry before a sidelite entry that keeps 5.
                    sourceDimension.Order = sourceDimension.OriginalOrder - 1
                    sourceDimension.DisplayName = "Door " & sourceDimension.OriginalDisplayName
                Case Else
                    'If not currently a door or sidelite, no dimension split necessary
            End Select
        End Sub

        ''' <summary>
        ''' Resolves a display-only tip-to-tip dimension by name: e.g. Width with BrickMouldSize
        ''' gives the base name "TipToTip Width", then "Brickmould Width Display Only", which is
        ''' looked up with Item. Returns Nothing without a lookup when the measurement type has no
        ''' base name; a CallSize type throws from GetTipToTipIdentifierString.
        ''' </summary>
        Public Shared Function FindTipToTipDisplayOnlyDimension(sourceDimensions As DimensionList, eTipToTipType As TipToTipTypes, dimensionType As MeasurementTypes) As Dimension
            Dim dimensionName = GetTipToTipDisplayOnlyDimensionName(eTipToTipType, dimensionType)
            If Not String.IsNullOrWhiteSpace(dimensionName) Then
                Return sourceDimensions.Item(dimensionName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing for measurement types that GetTipToTipDimensionName does not map,
        ''' otherwise the formatted name with the Display Only suffix.
        ''' </summary>
        Public Shared Function GetTipToTipDisplayOnlyDimensionName(tipToTipType As TipToTipTypes, dimensionType As MeasurementTypes) As String
            Dim baseBackendName = GetTipToTipDimensionName(dimensionType)
            If Not String.IsNullOrWhiteSpace(baseBackendName) Then
                Return FormatTipToTipDimensionName(baseBackendName, tipToTipType, True)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Converts the tip-to-tip type to its identifier text first, so this overload inherits the
        ''' CallSize exception and the empty identifier for unmapped types.
        ''' </summary>
        Public Shared Function FormatTipToTipDimensionName(baseBackendName As String, tipToTipType As TipToTipTypes, displayOnly As Boolean) As String
            Return FormatTipToTipDimensionName(baseBackendName, GetTipToTipIdentifierString(tipToTipType), displayOnly)
        End Function

        Public Shared Function FormatTipToTipDimensionName(baseBackendName As String, tipToTipTypeIdentifier As String, displayOnly As Boolean) As String
            ' A null or empty base name is returned unchanged, so the Display Only suffix is never
            ' added to it.
            If String.IsNullOrEmpty(baseBackendName) Then Return baseBackendName

            ' Every occurrence of the token TipToTip is replaced; with an empty identifier the
            ' token is simply removed, e.g. "TipToTip Height" becomes " Height" with a leading
            ' space.
            Dim finalName = baseBackendName.Replace("TipToTip", tipToTipTypeIdentifier)
            If displayOnly Then
                finalName = String.Format("{0} Display Only", finalName)
            End If

            Return finalName
        End Function

        ''' <summary>
        ''' Gives the base name containing the TipToTip token for each supported measurement type;
        ''' any other type yields Nothing, which callers check with IsNullOrWhiteSpace.
        ''' </summary>
        Public Shared Function GetTipToTipDimensionName(dimensionType As MeasurementTypes) As String
            Select Case dimensionType
                Case MeasurementTypes.Width
                    Return "TipToTip Width"
                Case MeasurementTypes.Height
                    Return "TipToTip Height"
                Case MeasurementTypes.ShortSide
                    Return "TipToTip Short Side"
                Case MeasurementTypes.TranConHeadLength
                    Return "TipToTip Head Length"
                Case MeasurementTypes.MajorRadius
                    Return "TipToTip Major Radius"
                Case MeasurementTypes.MinorRadius
                    Return "TipToTip Minor Radius"
                Case MeasurementTypes.Radius
                    Return "TipToTip Radius"
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Maps a tip-to-tip type to the text that replaces the TipToTip token; unmapped types give
        ''' String.Empty rather than Nothing.
        ''' </summary>
        Public Shared Function GetTipToTipIdentifierString(eTipToTipType As TipToTipTypes) As String
            Select Case eTipToTipType
                Case TipToTipTypes.RoughOpeningSize
                    Return "Rough Opening"
                Case TipToTipTypes.BrickMouldSize
                    Return "Brickmould"
                Case TipToTipTypes.MasonrySize
                    Return "Masonry"
                Case TipToTipTypes.InsideJamb
                    Return "Inside Jamb"
                Case TipToTipTypes.Tempered
                    Return "Glass"
                Case TipToTipTypes.Custom1Size
                    Return "Custom1"
                Case TipToTipTypes.Custom2Size
                    Return "Custom2"
                Case TipToTipTypes.CallSize
                    ' CallSize is rejected with an exception rather than an empty string, so every
                    ' name-building path above fails for it.
                    Throw New Exception("CallSize type is invalid in GetTipToTipIdentifierString() - there should not be a CallSize tip-to-tip dimension.")
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Sets Visible on each dimension of the listed types that the unit has, returning each
        ''' changed dimension paired with its visibility before the change. Types the unit lacks are
        ''' skipped, so the result can be shorter than the input; pass it to
        ''' RestoreOriginalVisibility to undo.
        ''' </summary>
        Public Shared Function SetVisiblitySaveOriginalVisibility(unit As AWindow, dimensionTypes As IList(Of MeasurementTypes), visibility As Boolean) As IList(Of Tuple(Of Dimension, Boolean))
            Dim foundDimension As Dimension = Nothing
            Dim results As New List(Of Tuple(Of Dimension, Boolean))(dimensionTypes.Count)

            For Each dimensionType In dimensionTypes
                foundDimension = unit.Dimensions.FindByType(dimensionType)
                If foundDimension IsNot Nothing Then
                    ' The old value is captured before the assignment below; swapping these two
                    ' lines would record the new visibility and make restoring have no effect.
                    results.Add(New Tuple(Of Dimension, Boolean)(foundDimension, foundDimension.Visible))
                    foundDimension.Visible = visibility
                End If
            Next

            Return results
        End Function

        ''' <summary>
        ''' Writes each saved visibility back in list order, so if a dimension appears more than
        ''' once the last pair for it wins; a Nothing list is ignored.
        ''' </summary>
        Public Shared Sub RestoreOriginalVisibility(originalInfo As IList(Of Tuple(Of Dimension, Boolean)))
            If originalInfo Is Nothing Then Return

            For Each pair In originalInfo
                pair.Item1.Visible = pair.Item2
            Next
        End Sub

    End Class

    Public Class BayBowGWHelpers

        ''' <summary>
        ''' Returns 0 for any configuration other than garden window. For a garden window it returns
        ''' the Garden Window Transom Count answer when that question exists and is above zero, else
        ''' 1.
        ''' </summary>
        Public Shared Function GetGardenWindowTransomCount(windowset As AWindowset) As Integer
            If windowset.ProductConfiguration = ProductConfigurations.GardenWindow Then
                If Not IsNothing(windowset.LayoutQuestions.Item("Garden Window Transom Count")) Then
                    If windowset.LayoutQuestions.Item("Garden Window Transom Count").CurrentFloatValue > 0 Then
                        ' Convert.ToInt32 rounds to the nearest whole number with ties going to
                        ' the even one, so 2.5 gives 2, 3.5 gives 4, and 0.3 passes the check
                        ' above yet converts to 0.
                        Return Convert.ToInt32(windowset.LayoutQuestions.Item("Garden Window Transom Count").CurrentFloatValue)
                    End If
                End If
                Return 1
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Adds the widths of windows whose location is in the list, plus each such window's right
        ''' mull, then removes the last right mull recorded from a match not at CornerObliqueLeft.
        ''' E.g. three matching windows 30, 40 and 30 wide, each with a 2-wide right mull, give 100
        ''' + 6 - 2 = 104.
        ''' </summary>
        Public Shared Function GetWidthByLocation(SourceWindowset As AWindowset, listLocations As List(Of StandardWindowLocations)) As Single
            Dim tempWidth As Single = 0
            Dim RightMullWidth As Single = 0
            For Each window As AWindow In SourceWindowset.Windows
                For Each loc As StandardWindowLocations In listLocations
                    ' A window is counted once per matching entry in listLocations, so a location
                    ' listed twice adds that window and its mull twice.
                    Select Case window.WindowLocation
                        Case loc
                            tempWidth += window.Width
                            If window.RightMull IsNot Nothing Then
                                ' CornerObliqueLeft matches still add their mull to the total but
                                ' never become the mull subtracted at the end.
                                If loc <> StandardWindowLocations.CornerObliqueLeft Then RightMullWidth = window.RightMull.Width
                                tempWidth += window.RightMull.Width
                            End If
                    End Select
                Next
            Next

            ' Subtracts only the last mull width recorded in window order; when no match had a
            ' right mull it is 0 and nothing is removed.
            tempWidth = tempWidth - RightMullWidth

            Return tempWidth
        End Function


        ''' <summary>
        ''' Same walk as GetWidthByLocation but sums only the right mulls; e.g. three matching
        ''' windows with 2-wide mulls give 6 - 2 = 4.
        ''' </summary>
        Public Shared Function GetMullWidthByLocation(SourceWindowset As AWindowset, listLocations As List(Of StandardWindowLocations)) As Single
            Dim tempWidth As Single = 0
            Dim RightMullWidth As Single = 0
            For Each window As AWindow In SourceWindowset.Windows
                For Each loc As StandardWindowLocations In listLocations
                    Select Case window.WindowLocation
                        Case loc
                            If window.RightMull IsNot Nothing Then
                                If loc <> StandardWindowLocations.CornerObliqueLeft Then RightMullWidth = window.RightMull.Width
                                tempWidth += window.RightMull.Width
                            End If
                    End Select
                Next
            Next

            tempWidth = tempWidth - RightMullWidth

            Return tempWidth
        End Function
    End Class

    Partial Public Class DrawingHelpers
        Inherits WeltaRia.VSACommon
        '-------------------------------------------------------------------------------------------------
        ' Purpose: Gets drawing offset.
        '-------------------------------------------------------------------------------------------------
        Public Shared Function GetDrawingOffset(ByVal window As WeltaRia.AWindow,
                                                ByVal OffsetBackendName As String,
                                                ByVal DefaultValue As Single,
                                                ByRef lOffsets As WeltaRia.DrawingOffsetList,
                                                ByRef OffsetCache As WeltaRia.ZALDETIACacheGeneric(Of String, WeltaRia.DrawingOffsetList)) As Single
            ' Starts from the caller's default, which is returned when no offset list is found or
            ' the list has no entry for OffsetBackendName.
            Dim AdjustedValue As Single = DefaultValue

            ' lOffsets is ByRef, so the list loaded here is handed back and later calls with the
            ' same variable skip the cache lookup; a caller reusing that variable for a different
            ' window keeps the first window's offsets.
            If lOffsets Is Nothing Then
                lOffsets = GetWindowDrawingOffsets(window, OffsetCache)
            End If
            If Not (lOffsets Is Nothing) Then
                ' Only the first entry matching the backend name is used.
                Dim doOffset As WeltaRia.DrawingOffset = lOffsets.FirstMatch(OffsetBackendName)
                If Not (doOffset Is Nothing) Then
                    AdjustedValue = doOffset.Value
                End If
            End If
            Return AdjustedValue
        End Function
        '-------------------------------------------------------------------------------------------------
        ' Purpose: Gets DrawingOffsets from the DB in a specific order
        '-------------------------------------------------------------------------------------------------
        Public Shared Function GetWindowDrawingOffsets(ByVal window As WeltaRia.AWindow,
                                                       ByRef OffsetCache As WeltaRia.ZALDETIACacheGeneric(Of String, WeltaRia.DrawingOffsetList)) As WeltaRia.DrawingOffsetList
            ' Picks the drawing offsets for a window by querying the data access layer once, then
            ' trying subsets from most to least specific until one is non-empty, and caches the
            ' chosen list under a key made of the five window attributes.
            Dim SeriesID As Integer = window.SeriesID
            ' Series 0 is searched when the window's own series has no match; the zero-valued
            ' locals below are what replaces product type, base product type, shape and
            ' configuration in the fallback searches.
            Dim GenericBaseWindowSeriesId As Integer = 0

            Dim ProductType As WeltaRia.ProductTypes = window.ProductType
            Dim EmptyProduct As WeltaRia.ProductTypes = 0

            Dim BaseProductType As WeltaRia.ProductTypes = window.BaseProductType
            Dim EmptyBaseProduct As WeltaRia.ProductTypes = 0

            Dim ProductShape As WeltaRia.WindowTypes = window.Shape
            Dim GenericProduct As WeltaRia.WindowTypes = 0

            Dim ProductConfiguration As WeltaRia.ProductConfigurations = window.ProductConfiguration
            Dim NoConfig As WeltaRia.ProductConfigurations = 0

            ' Enum values concatenate as their numbers, e.g. series 12 with product type 3, base
            ' 0, shape 1 and configuration 0 gives "12|3|0|1|0".
            Dim CacheKey As String = SeriesID & "|" & ProductType & "|" & BaseProductType & "|" & ProductShape & "|" & ProductConfiguration
            Dim DataInCache As WeltaRia.DrawingOffsetList
            ' A cached list is returned directly, skipping the query and the whole fallback
            ' search.
            DataInCache = OffsetCache.GetData(CacheKey)
            If Not (DataInCache Is Nothing) Then
                Return DataInCache
            End If

            ' The query uses the window's exact values, and every fallback subset is drawn from
            ' this one result, so later attempts can only find rows it returned.
            Dim AllDOs As WeltaRia.DrawingOffsetList = window.DataAccess.GetDrawingOffsets(SeriesID, ProductType, ProductShape, BaseProductType, ProductConfiguration)
            ' all these are out of order but they will be ordered when sub-set in theory.
            Dim WindowOffsets As WeltaRia.DrawingOffsetList = AllDOs.SubSetBySeries(SeriesID)
            Dim GenericWinOffsets As WeltaRia.DrawingOffsetList = AllDOs.SubSetBySeries(GenericBaseWindowSeriesId)

            ' First attempt: exact match on all five values, filtered from the full result rather
            ' than from WindowOffsets.
            Dim FinalList As WeltaRia.DrawingOffsetList = AllDOs.SubSet(SeriesID, ProductType, ProductShape, BaseProductType, ProductConfiguration)
            If FinalList.Count = 0 Then
                ' Dropping only the configuration comes next; it is skipped when the configuration
                ' is already the empty value because it would repeat the exact match.
                If ProductConfiguration <> NoConfig Then
                    FinalList = WindowOffsets.SubSet(SeriesID, ProductType, ProductShape, BaseProductType, NoConfig)
                End If

                If FinalList.Count = 0 Then
                    ' Then each single value is replaced in turn by its zero value: shape, base
                    ' product type, product type, then series; an attempt that finds rows stops
                    ' the chain.
                    FinalList = WindowOffsets.SubSet(SeriesID, ProductType, GenericProduct, BaseProductType, ProductConfiguration)

                    If FinalList.Count = 0 Then
                        FinalList = WindowOffsets.SubSet(SeriesID, ProductType, ProductShape, EmptyBaseProduct, ProductConfiguration)

                        If FinalList.Count = 0 Then
                            FinalList = WindowOffsets.SubSet(SeriesID, EmptyProduct, ProductShape, BaseProductType, ProductConfiguration)

                            If FinalList.Count = 0 Then
                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, ProductType, ProductShape, BaseProductType, ProductConfiguration)

                                If FinalList.Count = 0 Then
                                    ' When the configuration is set, the same single replacements
                                    ' are retried with the configuration also emptied, jumping to
                                    ' ExitFunction on the first hit; the paired replacements below
                                    ' run only if all of these miss.
                                    If ProductConfiguration <> NoConfig Then
                                        FinalList = WindowOffsets.SubSet(SeriesID, ProductType, GenericProduct, BaseProductType, NoConfig)
                                        If FinalList.Count <> 0 Then
                                            GoTo ExitFunction
                                        End If
                                        FinalList = WindowOffsets.SubSet(SeriesID, ProductType, ProductShape, EmptyBaseProduct, NoConfig)
                                        If FinalList.Count <> 0 Then
                                            GoTo ExitFunction
                                        End If
                                        FinalList = WindowOffsets.SubSet(SeriesID, EmptyProduct, ProductShape, BaseProductType, NoConfig)
                                        If FinalList.Count <> 0 Then
                                            GoTo ExitFunction
                                        End If
                                        FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, ProductType, ProductShape, BaseProductType, NoConfig)
                                        If FinalList.Count <> 0 Then
                                            GoTo ExitFunction
                                        End If
                                    End If

                                    ' Second tier replaces pairs of values: shape with base
                                    ' product, product with shape, series with shape, product with
                                    ' base product, series with base product, then series with
                                    ' product, first with the window's configuration and then,
                                    ' below, with none.
                                    FinalList = WindowOffsets.SubSet(SeriesID, ProductType, GenericProduct, EmptyBaseProduct, ProductConfiguration)

                                    If FinalList.Count = 0 Then
                                        FinalList = WindowOffsets.SubSet(SeriesID, EmptyProduct, GenericProduct, BaseProductType, ProductConfiguration)

                                        If FinalList.Count = 0 Then
                                            FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, ProductType, GenericProduct, BaseProductType, ProductConfiguration)

                                            If FinalList.Count = 0 Then
                                                FinalList = WindowOffsets.SubSet(SeriesID, EmptyProduct, ProductShape, EmptyBaseProduct, ProductConfiguration)

                                                If FinalList.Count = 0 Then
                                                    FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, ProductType, ProductShape, EmptyBaseProduct, ProductConfiguration)

                                                    If FinalList.Count = 0 Then
                                                        FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, EmptyProduct, ProductShape, BaseProductType, ProductConfiguration)

                                                        If FinalList.Count = 0 Then
                                                            If ProductConfiguration <> NoConfig Then
                                                                FinalList = WindowOffsets.SubSet(SeriesID, ProductType, GenericProduct, EmptyBaseProduct, NoConfig)
                                                                If FinalList.Count <> 0 Then
                                                                    GoTo ExitFunction
                                                                End If
                                                                FinalList = WindowOffsets.SubSet(SeriesID, EmptyProduct, GenericProduct, BaseProductType, NoConfig)
                                                                If FinalList.Count <> 0 Then
                                                                    GoTo ExitFunction
                                                                End If
                                                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, ProductType, GenericProduct, BaseProductType, NoConfig)
                                                                If FinalList.Count <> 0 Then
                                                                    GoTo ExitFunction
                                                                End If
                                                                FinalList = WindowOffsets.SubSet(SeriesID, EmptyProduct, ProductShape, EmptyBaseProduct, NoConfig)
                                                                If FinalList.Count <> 0 Then
                                                                    GoTo ExitFunction
                                                                End If
                                                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, ProductType, ProductShape, EmptyBaseProduct, NoConfig)
                                                                If FinalList.Count <> 0 Then
                                                                    GoTo ExitFunction
                                                                End If
                                                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, EmptyProduct, ProductShape, BaseProductType, NoConfig)
                                                                If FinalList.Count <> 0 Then
                                                                    GoTo ExitFunction
                                                                End If
                                                            End If

                                                            ' Third tier replaces three values: product, shape
                                                            ' and base product; then series, shape and base
                                                            ' product; series, product and shape; series,
                                                            ' product and base product.
                                                            FinalList = WindowOffsets.SubSet(SeriesID, EmptyProduct, GenericProduct, EmptyBaseProduct, ProductConfiguration)

                                                            If FinalList.Count = 0 Then
                                                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, ProductType, GenericProduct, EmptyBaseProduct, ProductConfiguration)

                                                                If FinalList.Count = 0 Then
                                                                    FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, EmptyProduct, GenericProduct, BaseProductType, ProductConfiguration)

                                                                    If FinalList.Count = 0 Then
                                                                        FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, EmptyProduct, ProductShape, EmptyBaseProduct, ProductConfiguration)

                                                                        If FinalList.Count = 0 Then
                                                                            If ProductConfiguration <> NoConfig Then
                                                                                FinalList = WindowOffsets.SubSet(SeriesID, EmptyProduct, GenericProduct, EmptyBaseProduct, NoConfig)
                                                                                If FinalList.Count <> 0 Then
                                                                                    GoTo ExitFunction
                                                                                End If
                                                                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, ProductType, GenericProduct, EmptyBaseProduct, NoConfig)
                                                                                If FinalList.Count <> 0 Then
                                                                                    GoTo ExitFunction
                                                                                End If
                                                                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, EmptyProduct, GenericProduct, BaseProductType, NoConfig)
                                                                                If FinalList.Count <> 0 Then
                                                                                    GoTo ExitFunction
                                                                                End If
                                                                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, EmptyProduct, ProductShape, EmptyBaseProduct, NoConfig)
                                                                                If FinalList.Count <> 0 Then
                                                                                    GoTo ExitFunction
                                                                                End If
                                                                            End If

                                                                            ' Last resort is series 0 with every value emptied,
                                                                            ' first with the window's configuration and then
                                                                            ' with none; if this also misses, FinalList is
                                                                            ' empty.
                                                                            FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, EmptyProduct, GenericProduct, EmptyBaseProduct, ProductConfiguration)

                                                                            If FinalList.Count = 0 Then
                                                                                FinalList = GenericWinOffsets.SubSet(GenericBaseWindowSeriesId, EmptyProduct, GenericProduct, EmptyBaseProduct, NoConfig)
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

' Every path that searched ends here, so the final list is cached under the key even when it is
' empty.
ExitFunction:
            OffsetCache.AddData(FinalList, CacheKey)
            Return FinalList
        End Function

        ''' <summary>
        ''' Angle of a segment from its start point to its end point, in radians from 0 up to but
        ''' not including 2π; direction matters, so swapping the ends changes the result by π.
        ''' </summary>
        Public Shared Function GetAngle(ByVal oLine As LineSegment) As Double
            GetAngle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
        End Function

        ''' <summary>
        ''' Measures the grille bar by its DrawStart and DrawEnd points.
        ''' </summary>
        Public Shared Function GetAngle(ByVal oGB As GrilleBar) As Double
            GetAngle = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
        End Function

        Public Shared Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
            Const myPI As Double = Math.PI
            Dim dAngle As Double

            'How does this function work.
            'Here's the thing. a tan( opp/adj ) gives us the angle between 0 and +/- 1.5708 radians or 0 and +/- 90 degrees.
            'That's only X by the way, Pi gives X a whopping 360 degrees. What we need to do to get the right angle is
            'add or subtract the relative angles inside of the quadrant. This angle in a given quadrant is ALWAYS the same as
            'the "angle" from tan, so we either add or subtract.

            'If Start Y>End Y and StartX>EndX then the line is going down-left (sloping towards the bottom-right)
            'If Start Y<End Y and StartX>EndX then the line is going up-left (sloping towards the top-right)
            'If Start Y<End Y and StartX<EndX then the line is going up-right (sloping towards the top-right)
            'If Start Y>End Y and StartX<EndX then the line is going down-right (sloping towards the bottom-right)

            'First check for vertical lines
            If Math.Round(CDbl(TempStartX), 8) = Math.Round(CDbl(TempEndX), 8) Then
                ' Ends are treated as vertical when their X values agree to eight decimal places,
                ' which avoids dividing by a near-zero run below. Equal Y values, including a
                ' zero-length segment, fall to the else branch and give 3π/2.
                If TempStartY < TempEndY Then
                    dAngle = 90.0 / 180.0 * myPI
                Else
                    dAngle = 270.0 / 180.0 * myPI
                End If
            Else
                'Get the basic angle
                dAngle = Math.Atan(Math.Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
                'Round the result for comparison to zero
                If dAngle < 0.000001 Then
                    ' Angles under 0.000001 radians are forced to exactly 0 so a nearly horizontal
                    ' line maps to 0 or π below.
                    If Not (dAngle = 0) Then
                        dAngle = 0
                    End If
                End If
                'Add or subtract the angle from 0
                If TempStartX < TempEndX Then
                    ' Atan of the absolute slope lies between 0 and π/2 and is placed in a
                    ' quadrant by the signs of run and rise; e.g. (0,0) to (-1,1) gives π/4, then
                    ' StartX > EndX with StartY < EndY gives π - π/4 = 3π/4.
                    If TempStartY < TempEndY Then
                        'add
                        dAngle = dAngle
                    Else
                        'subtract
                        dAngle = 2 * myPI - dAngle
                    End If
                Else
                    ' Equal Y values count as the else case here, so a line toward smaller X with
                    ' no rise gives π + 0 = π.
                    If TempStartY < TempEndY Then
                        'add
                        dAngle = myPI - dAngle
                    Else
                        'subtract
                        dAngle = myPI + dAngle
                    End If
                End If
            End If
            'The answers should be no more than 2*PI and no less than 0. Process to fix that.
            Do While (dAngle >= 2 * myPI)
                ' Only the 2π - 0 case reaches 2π, such as a line toward larger X with equal Y,
                ' and it is wrapped to 0; no branch yields a negative value.
                dAngle -= 2 * myPI
            Loop

            Return dAngle

        End Function

        ''' <summary>
        ''' Reads a DXF file and returns the containers rendered from it; returns Nothing when the
        ''' file does not exist, when rendering yields Nothing or no containers, or when any
        ''' exception is thrown.
        ''' </summary>
        Public Shared Function LoadDXFToPrimeContainer(ByVal dxfPath As String) As ArrayList
            Dim TempDxfStream As System.IO.StreamReader = Nothing
            Try
                Dim TempDxfInfo As New System.IO.FileInfo(dxfPath)
                If TempDxfInfo.Exists Then
                    ' The stream is opened only after the existence check, and the Finally block
                    ' closes it on every exit, including the returns inside the Try.
                    TempDxfStream = System.IO.File.OpenText(dxfPath)

                    Dim AllContainers As ArrayList = (New DrawDXF.RenderDXF).RenderDXFDrawing(TempDxfStream)

                    If Not AllContainers Is Nothing AndAlso AllContainers.Count > 0 Then

                        For Each oContainer As Primes.PrimeContainer In AllContainers
                            For Each oLayer As Primes.LayerContainer In oContainer.oLayers
                                For i = 0 To oLayer.oPrimes.Count - 1
                                    Dim oPrime As Primes.ADrawItems = CType(oLayer.oPrimes(i), Primes.ADrawItems)
                                    If TypeOf (oPrime) Is Primes.DrawArc Then
                                        Dim tempPrime As Primes.DrawArc = CType(oPrime, Primes.DrawArc)
                                    End If
                                Next
                            Next
                        Next

                        Return AllContainers
                    End If
                End If
            Catch ex As Exception
                ' Any error while opening, rendering or walking the containers is swallowed and
                ' shows only as a Nothing result.
                Return Nothing
            Finally
                If TempDxfStream IsNot Nothing Then TempDxfStream.Close()
            End Try

            Return Nothing

        End Function

        '------------------------------------------------------------------------
        ' Translate the Primes collection by the specified x,y amount. 
        ' Added for GW straight line drawings since the generic drawings are drawn oriented correctly to the wall.
        ' It is too hard to rotate while drawing to the line segment. Always quicker and easier to transform/translate instead.
        '------------------------------------------------------------------------
        Public Shared Function TranslateLayers(ByVal translationX As Single, ByVal translationY As Single, ByVal oLayers As ArrayList) As ArrayList
            ' Builds new layer containers with the same names holding the shifted primes; items of
            ' any type other than these two are left out of the result.
            Dim newLayers As New ArrayList
            For Each oLayer As Primes.LayerContainer In oLayers
                Dim newLayer As New Primes.LayerContainer(oLayer.sLayerName)
                For Each oPrime As Object In oLayer.oPrimes
                    ' Matching is on the exact runtime type name, so a class derived from DrawLine
                    ' or DrawArc has a different name and is dropped.
                    Select Case oPrime.GetType.ToString
                        Case "DorroTo.RenderControl.Primes.DrawLine"
                            Dim oDrawLine As Primes.DrawLine = CType(oPrime, Primes.DrawLine)
                            oDrawLine.X1 += translationX
                            oDrawLine.X2 += translationX
                            oDrawLine.Y1 += translationY
                            oDrawLine.Y2 += translationY
                            newLayer.oPrimes.Add(oDrawLine)
                        Case "DorroTo.RenderControl.Primes.DrawArc"
                            Dim oDrawArc As Primes.DrawArc = CType(oPrime, Primes.DrawArc)
                            ' Only the center is shifted, since moving an arc changes nothing but
                            ' its position.
                            oDrawArc.CenterX += translationX
                            oDrawArc.CenterY += translationY
                            newLayer.oPrimes.Add(oDrawArc)
                    End Select
                Next
                newLayers.Add(newLayer)
            Next

            Return newLayers
        End Function

        ' this function is used to loop thru a number of componenets and merge all the generic prime lists into one layer.
        Public Shared Function GenerateGenericLayer(ByVal LayerName As String, ByVal SourceComponents As IComponent()) As Primes.LayerContainer
            ' Collects the general prime lists of all components into one new layer in component
            ' order, keeping only DrawLine and DrawArc primes matched by exact type name.
            Dim oLayer As New Primes.LayerContainer(LayerName)
            For Each oComp As IComponent In SourceComponents
                For Each oPrime As Primes.ADrawItems In oComp.GenerateGeneralPrimeList
                    Select Case oPrime.GetType.ToString
                        Case "DorroTo.RenderControl.Primes.DrawLine"
                            Dim line As Primes.DrawLine = CType(oPrime, Primes.DrawLine)
                            oLayer.AddPrime(line)
                        Case "DorroTo.RenderControl.Primes.DrawArc"
                            Dim arc As Primes.DrawArc = CType(oPrime, Primes.DrawArc)
                            oLayer.AddPrime(arc)
                    End Select
                Next
            Next

            Return oLayer
        End Function

        ''' <summary>
        ''' Approximates an arc centred on the origin with FaceCount straight segments of equal
        ''' angle, in radians. E.g. start 0, sweep π/2, radius 10 and two faces give segments from
        ''' (10,0) to about (7.07,7.07) and on to (0,10).
        ''' </summary>
        Public Shared Function ConvertRadiusLineToPolyLine(StartAngle As Double, SweepAngle As Double, Radius As Double, FaceCount As Integer) As LineComponent()
            Dim ListOfLines As New System.Collections.Generic.List(Of LineComponent)
            ' The absolute sweep is used, so a negative sweep still steps toward increasing angle
            ' from StartAngle; a FaceCount of zero or less skips the loop and returns an empty
            ' array.
            Dim SectorAngle As Double = Math.Abs(SweepAngle) / FaceCount
            For Angle As Integer = 0 To FaceCount - 1
                ' Each segment ends at the angle the next one starts from, so the segments join
                ' end to end; the loop variable is a face index, not an angle.
                ListOfLines.Add(New LineComponent(New PointD(Math.Cos(StartAngle + (SectorAngle * Angle)) * Radius, Math.Sin(StartAngle + (SectorAngle * Angle)) * Radius), New PointD(Math.Cos(StartAngle + (SectorAngle * (Angle + 1))) * Radius, Math.Sin(StartAngle + (SectorAngle * (Angle + 1))) * Radius), False))
            Next

            Return ListOfLines.ToArray
        End Function
    End Class

End Class
