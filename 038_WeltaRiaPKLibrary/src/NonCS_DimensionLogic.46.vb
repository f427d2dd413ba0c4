' Keeps a corner unit's side widths, per-window frame widths and tip-to-tip widths in step, and
' picks design-pressure (DP) filter records that match a requested rating. For side widths,
' SyncWindowToWindowsetDimensions_CornerUnit picks a direction from GrowSize. The sticky-aware
' pass adds up each side's windows and vertical mulls, clears sticky flags on a side whose
' all-sticky total misses its overall width, then rewrites every window's Frame Width and places
' windows left to right. Tip-to-tip widths are the side widths plus the left or right offset, and
' a cleared value of -1 makes the next sync re-seed them from the sides. DPFilterRecordList rounds
' requested positive and negative ratings to ratings present in the list, then filters records by
' rating and by attributes.
Option Strict Off
Option Explicit On
Imports ZALDETIA.CommonLibrary.ConstantsManagement
Imports ZALDETIA.CommonLibrary.ExceptionManagement
Imports ZALDETIA.CommonLibrary.GeneralMath
Imports WeltaRia.ParadigmPlusData
Imports WeltaRia.AutomationInterface
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports ZALDETIA.CommonLibrary.StringManagement
Imports WeltaRia.ProjectProposalData
Imports WeltaRia.RenderControl
Imports ZALDETIA.CommonLibrary.NumberManagement

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Corner Unit Syncing Helper Methods"
    ''' <summary>
    ''' Side totals are gathered from the windows whose "Corner Unit Location" answer is "Side 1" or
    ''' "Side 2". Every window's "Frame Width" is then set to either its current width or an equal
    ''' share of whatever the sticky windows, the mulls and the corner offset leave of the overall
    ''' side width.
    ''' </summary>
    Protected Overridable Sub SyncCornerUnitSideSizesToFrameSizes(ByVal SourceWindowset As AWindowset)
        'Performed when a user chooses to make Squish sizes which adjusts all sticky units, then resized a corner unit 
        'frame size and chose to right adjust.  Since the other sticky units did not change sizes, the total of 
        'the frame sizes of all windows does not equal the overall side width.  In order to ensure that the 
        'sizes are correct on the corner unit sides, set the side sizes to the the total of the frame sizes

        Dim StartingXPos As Single
        ' Added once to each side's unit width and subtracted once from each side in
        ' GetCornerUnitWidths, so the shared mitered corner frame is accounted for on both sides.
        Dim CornerUnitOverallFrameOffset As Single
        Dim Side1Overall As Single
        Dim Side1StickyTotal As Single
        Dim Side1NotStickyTotal As Single
        ' Total width of the vertical mulls on side 1 that belong to the windowset's own mull
        ' collection.
        Dim Side1AVMTotal As Single
        ' Counts the sticky-width windows on side 1, not mulls; it is compared with the "Side 1
        ' Number Wide" answer to tell whether every unit on the side is sticky.
        Dim Side1VerticalMDCount As Single
        Dim Side2Overall As Single
        Dim Side2StickyTotal As Single
        Dim Side2NotStickyTotal As Single
        Dim Side2AVMTotal As Single
        Dim Side2VerticalMDCount As Single
        ' Sum of all side 1 window widths, later increased by the mull total and the corner
        ' offset.
        Dim Side1UnitWidth As Single
        Dim Side2UnitWidth As Single
        Dim FrameWidthDim As Dimension
        Dim SideDim As Dimension
        Dim MullDim As Mull
        Dim MullList As MullList
        Dim Side1WidthDim As Dimension
        Dim Side2WidthDim As Dimension
        Dim TheWindow As AWindow
        Dim SideLocation As String
        Dim NewSideWidth As Single
        Dim DimQuestion1 As Question
        Dim DimQuestion2 As Question
        Dim DimQuestion1Value As Single
        Dim DimQuestion2Value As Single
        Dim DimQuestion1Eval As Boolean
        Dim DimQuestion2Eval As Boolean
        Dim iLCV As Integer
        Dim tempWindow As AWindow

        ' Silently does nothing for a missing windowset or any configuration other than a corner
        ' unit.
        If SourceWindowset Is Nothing Then Exit Sub
        If SourceWindowset.ProductConfiguration <> ProductConfigurations.pcCornerUnit Then Exit Sub

        MullList = New MullList()
        Side1WidthDim = SourceWindowset.Dimensions("Side 1 Width")
        Side2WidthDim = SourceWindowset.Dimensions("Side 2 Width")
        If Side1WidthDim Is Nothing OrElse Side2WidthDim Is Nothing Then Exit Sub
        ' A zero or negative side width is treated as unset, so no frame widths are derived from
        ' it.
        If Side1WidthDim.Value <= 0 OrElse Side2WidthDim.Value <= 0 Then Exit Sub
        DimQuestion1 = SourceWindowset.LayoutQuestions.Item("Side 1 Number Wide")
        DimQuestion2 = SourceWindowset.LayoutQuestions.Item("Side 2 Number Wide")
        ' Both "Number Wide" layout answers are needed, because they give the unit count per side
        ' used to work out the non-sticky count.
        If DimQuestion1 Is Nothing OrElse DimQuestion2 Is Nothing Then Exit Sub

        For iLCV = 1 To 2 'Loop 2 times.  First time, evaluate the stickies.  If any unit is set incorrectly 
            'then override and set as non sticky and then recalc.

            Side1Overall = Side1WidthDim.Value
            Side2Overall = Side2WidthDim.Value

            ' Totals are reset on each pass, so the second pass sees the sticky flags that the
            ' first pass cleared. The values left over after the loop are the ones used in the
            ' layout step below.
            Side1StickyTotal = 0
            Side2StickyTotal = 0
            Side1AVMTotal = 0
            Side2AVMTotal = 0
            Side1VerticalMDCount = 0
            Side2VerticalMDCount = 0
            Side1UnitWidth = 0
            Side2UnitWidth = 0

            ' Running X position for the layout step; each window is placed here, and it moves
            ' forward past that window's right mulls.
            StartingXPos = SourceWindowset.StartX
            ' The following compensates for the frame that is shared between the two sides of the corner unit.
            CornerUnitOverallFrameOffset = GetMiteredCornerOverallFrameOffset(SourceWindowset)

            ' First walk over the windows gathers per-side totals; nothing is written to the
            ' windows here.
            For Each TheWindow In SourceWindowset.Windows
                SideDim = TheWindow.Dimensions.Item("Corner Unit Location")
                If SideDim IsNot Nothing Then
                    If SideDim.CurrentAnswer IsNot Nothing Then
                        Select Case SideDim.CurrentAnswerBackendName
                            Case "Side 1"
                                ' Side 1 windows contribute their left mulls and side 2 windows
                                ' their right mulls. For any other answer MullList keeps the
                                ' previous list, but the nested Select below adds nothing for it.
                                MullList = TheWindow.LeftMulls
                            Case "Side 2"
                                MullList = TheWindow.RightMulls
                        End Select
                        For Each MullDim In MullList
                            If MullDim.MullOrientation = MullOrientations.moVertical Then
                                Select Case SideDim.CurrentAnswerBackendName
                                    Case "Side 1"
                                        ' Only mulls held in the windowset's own mull collection
                                        ' count, so a mull that is not in that collection adds no
                                        ' width.
                                        If SourceWindowset.mulls.Contains(MullDim) Then
                                            Side1AVMTotal += MullDim.Width
                                        End If
                                    Case "Side 2"
                                        If SourceWindowset.mulls.Contains(MullDim) Then
                                            Side2AVMTotal += MullDim.Width
                                        End If
                                End Select
                            End If
                        Next
                    End If
                End If

                ' A window with no location dimension is matched against an empty string, so it
                ' falls through both cases and adds nothing to either side.
                Select Case If(SideDim IsNot Nothing, SideDim.CurrentAnswerBackendName, "")
                    Case "Side 1"

                        Side1UnitWidth += TheWindow.Width
                        If TheWindow.StickyWidth Then
                            Side1StickyTotal += TheWindow.Width
                            Side1VerticalMDCount += 1
                        End If
                    Case "Side 2"

                        Side2UnitWidth += TheWindow.Width
                        If TheWindow.StickyWidth Then
                            Side2StickyTotal += TheWindow.Width
                            Side2VerticalMDCount += 1
                        End If
                End Select
            Next

            ' Example: side 1 windows 30 and 32 wide, mulls 2, corner offset 4 give a unit width
            ' of 68.
            Side1UnitWidth += Side1AVMTotal + CornerUnitOverallFrameOffset
            Side2UnitWidth += Side2AVMTotal + CornerUnitOverallFrameOffset

            DimQuestion1Eval = False
            DimQuestion2Eval = False
            ' A side is flagged only when every unit on it is sticky and the sticky widths plus
            ' mulls miss the overall width. Example: Number Wide 2, two sticky windows of 30 and
            ' 32, mulls 2, overall 70: 64 <> 70, so side 1 is flagged.
            If DimQuestion1.CurrentFloatValue = Side1VerticalMDCount Then
                If (Side1StickyTotal + Side1AVMTotal) <> Side1Overall Then DimQuestion1Eval = True
            End If
            If DimQuestion2.CurrentFloatValue = Side2VerticalMDCount Then
                If (Side2StickyTotal + Side2AVMTotal) <> Side2Overall Then DimQuestion2Eval = True
            End If

            'If one or both sides are not correct, then set the sticky flag to false so that the side widths will have
            ' to expand and shrink.
            If DimQuestion1Eval = False AndAlso DimQuestion2Eval = False Then
                Exit For 'This exits Loop programmatically, it does not prevent the code from executing again
            End If

            ' On each flagged side every window loses its sticky flag, so on the next pass the
            ' sticky total and count drop and the windows are sized by share instead of keeping
            ' their widths. The loop runs at most twice.
            For Each tempWindow In SourceWindowset.Windows
                SideDim = tempWindow.Dimensions.Item("Corner Unit Location")
                If SideDim IsNot Nothing Then
                    If SideDim.CurrentAnswer IsNot Nothing Then
                        Select Case SideDim.CurrentAnswerBackendName
                            Case "Side 1"
                                If DimQuestion1Eval Then tempWindow.StickyWidth = False
                            Case "Side 2"
                                If DimQuestion2Eval Then tempWindow.StickyWidth = False
                        End Select
                    End If
                End If
            Next
        Next

        ' Layout pass: positions each window, sets its Frame Width and moves its right mulls. It
        ' relies on the totals from the last pass above.
        For Each TheWindow In SourceWindowset.Windows
            TheWindow.StartX = StartingXPos
            TheWindow.StartY = SourceWindowset.StartY
            SideDim = TheWindow.Dimensions.Item("Corner Unit Location")
            If SideDim IsNot Nothing Then
                If SideDim.CurrentAnswer IsNot Nothing Then
                    Select Case SideDim.CurrentAnswerBackendName
                        Case "Side 1"
                            ' The current width is kept when the side's unit width plus its mull
                            ' total equals the overall width, or when the window is sticky.
                            ' Otherwise the window gets an equal share of the leftover width.
                            If (Side1UnitWidth + Side1AVMTotal = Side1Overall) OrElse (TheWindow.StickyWidth) Then
                                NewSideWidth = TheWindow.Width
                            Else
                                ' The non-sticky count is the Number Wide answer minus the sticky
                                ' count. Example: Number Wide 3 with 1 sticky window gives 2 units
                                ' to share the remainder.
                                NewSideWidth = GetCornerUnitWidths(Side1Overall, Side1AVMTotal, Side1StickyTotal, DimQuestion1.CurrentFloatValue - Side1VerticalMDCount, CornerUnitOverallFrameOffset)
                            End If
                        Case "Side 2"
                            If (Side2UnitWidth + Side2AVMTotal = Side2Overall) OrElse (TheWindow.StickyWidth) Then
                                NewSideWidth = TheWindow.Width
                            Else
                                NewSideWidth = GetCornerUnitWidths(Side2Overall, Side2AVMTotal, Side2StickyTotal, DimQuestion2.CurrentFloatValue - Side2VerticalMDCount, CornerUnitOverallFrameOffset)
                            End If
                    End Select
                End If
            End If
            ' Written as a default answer, not as a user answer, so the frame width is marked as
            ' derived.
            FrameWidthDim = TheWindow.Dimensions("Frame Width")
            If FrameWidthDim IsNot Nothing Then FrameWidthDim.SetValueAndAnsweredBy(NewSideWidth, AnsweredBy.abDefaultValue)

            ' Each right mull starts at the window's EndX, and the running position jumps to the
            ' farthest mull end seen so far. Windows without right mulls leave the position
            ' unchanged for the next window.
            For Each MullDim In TheWindow.RightMulls
                MullDim.StartX = TheWindow.EndX
                If MullDim.EndX > StartingXPos Then StartingXPos = MullDim.EndX
            Next

        Next
    End Sub

    ''' <summary>
    ''' Equal share of a side for each non-sticky unit. Example: overall 100, mulls 2, sticky 30,
    ''' offset 4, count 2 gives (100-2-30-4)/2 = 32. A count of zero or less returns 0 instead of
    ''' dividing.
    ''' </summary>
    Private Function GetCornerUnitWidths(ByVal OverallSideWidth As Single, ByVal TotalMullWidth As Single, ByVal TotalStickyWidths As Single, ByVal NotStickyUnitCount As Single, ByVal OverallFrameCornerOffset As Single) As Single
        Dim d As Single = 0
        If NotStickyUnitCount > 0 Then d = (OverallSideWidth - TotalMullWidth - TotalStickyWidths - OverallFrameCornerOffset) / NotStickyUnitCount
        Return d
    End Function

    ''' <summary>
    ''' Pushes the side widths into the tip-to-tip dimensions. It runs only when the windowset, the
    ''' offsets, all four dimensions and positive side widths are present.
    ''' </summary>
    Public Overridable Sub SyncCornerSizesToTipToTipSizes(ByVal SourceWindowset As AWindowset, ByVal SourceOffsets As OffsetSettings)
        If SourceWindowset Is Nothing OrElse SourceOffsets Is Nothing Then Exit Sub
        If SourceWindowset.ProductConfiguration <> ProductConfigurations.pcCornerUnit Then Exit Sub
        Dim Side1Dim As Dimension = SourceWindowset.Dimensions("Side 1 Width")
        Dim Side2Dim As Dimension = SourceWindowset.Dimensions("Side 2 Width")
        Dim TipToTipSide1Dim As Dimension = SourceWindowset.Dimensions("TipToTip Side 1 Width")
        Dim TipToTipSide2Dim As Dimension = SourceWindowset.Dimensions("TipToTip Side 2 Width")
        If Side1Dim Is Nothing OrElse Side2Dim Is Nothing Then Exit Sub
        If TipToTipSide1Dim Is Nothing OrElse TipToTipSide2Dim Is Nothing Then Exit Sub
        If Side1Dim.Value <= 0 OrElse Side2Dim.Value <= 0 Then Exit Sub

        ' Side 1 uses the left offset and side 2 the right offset. Example: side 1 width 48 with a
        ' left offset of 1.5 gives a tip-to-tip width of 49.5.
        TipToTipSide1Dim.SetValueAndAnsweredBy(Side1Dim.Value + SourceOffsets.LeftSideOffset, AnsweredBy.abDefaultValue)
        TipToTipSide2Dim.SetValueAndAnsweredBy(Side2Dim.Value + SourceOffsets.RightSideOffset, AnsweredBy.abDefaultValue)

    End Sub

    ''' <summary>
    ''' Inverse of SyncCornerSizesToTipToTipSizes: derives the side widths from the tip-to-tip
    ''' widths, seeding the tip-to-tip values first when both are unset.
    ''' </summary>
    Public Overridable Sub SyncTipToTipSizesToCornerSizes(ByVal SourceWindowset As AWindowset, ByVal SourceOffsets As OffsetSettings)
        If SourceWindowset.ProductConfiguration <> ProductConfigurations.pcCornerUnit Then Exit Sub
        Dim Side1Dim As Dimension = SourceWindowset.Dimensions("Side 1 Width")
        Dim Side2Dim As Dimension = SourceWindowset.Dimensions("Side 2 Width")
        Dim TipToTipSide1Dim As Dimension = SourceWindowset.Dimensions("TipToTip Side 1 Width")
        Dim TipToTipSide2Dim As Dimension = SourceWindowset.Dimensions("TipToTip Side 2 Width")
        If Side1Dim Is Nothing OrElse Side2Dim Is Nothing Then Exit Sub
        If TipToTipSide1Dim Is Nothing OrElse TipToTipSide2Dim Is Nothing Then Exit Sub

        ' Both tip-to-tip values at or below zero, as left by ClearCornerUnitTipToTipDimensions,
        ' count as unset. They are then rebuilt from the sides, so the subtraction below gives
        ' back the same side widths.
        If TipToTipSide1Dim.Value <= 0 AndAlso TipToTipSide2Dim.Value <= 0 Then
            TipToTipSide1Dim.SetValueAndAnsweredBy(Side1Dim.Value + SourceOffsets.LeftSideOffset, AnsweredBy.abDefaultValue)
            TipToTipSide2Dim.SetValueAndAnsweredBy(Side2Dim.Value + SourceOffsets.RightSideOffset, AnsweredBy.abDefaultValue)
        End If

        ' Example: tip-to-tip 50 with a left offset of 1.5 sets side 1 to 48.5. If only one
        ' tip-to-tip value is unset, that side becomes a negative value minus its offset.
        Side1Dim.SetValueAndAnsweredBy(TipToTipSide1Dim.Value - SourceOffsets.LeftSideOffset, AnsweredBy.abDefaultValue)
        Side2Dim.SetValueAndAnsweredBy(TipToTipSide2Dim.Value - SourceOffsets.RightSideOffset, AnsweredBy.abDefaultValue)

        'The above is done because under most cases (all except Jamb on Jamb) the 
        'user selects a TipToTip dimension which takes into account existing frames
        'on the assembled side.  This step uses the existing corner size (the default that would 
        'be used for subsequent windows and mulls) to determine what element size would give
        'the desired composite size for the assembled side.
    End Sub

    ''' <summary>
    ''' Marks both tip-to-tip widths as unset with -1, which makes the next
    ''' SyncTipToTipSizesToCornerSizes re-seed them from the current side widths.
    ''' </summary>
    Public Sub ClearCornerUnitTipToTipDimensions(ByVal SourceWindowset As AWindowset)
        If SourceWindowset.ProductConfiguration <> ProductConfigurations.pcCornerUnit Then Exit Sub

        SourceWindowset.Dimensions.SetDimensionValue("TipToTip Side 1 Width", -1)
        SourceWindowset.Dimensions.SetDimensionValue("TipToTip Side 2 Width", -1)

    End Sub

    Private Sub SyncWindowToWindowsetDimensions_CornerUnit(ByVal SourceWindowset As AWindowset)

        ' GrowSize selects sizing the frames from the side widths. Otherwise the sticky-aware pass
        ' above rewrites each window's Frame Width from the side totals.
        If SourceWindowset.GrowSize Then SyncFrameSizesToCornerUnitSideSizes(SourceWindowset) Else SyncCornerUnitSideSizesToFrameSizes(SourceWindowset)

    End Sub

#End Region

    ''' <summary>
    ''' One row of DP rating data. Numeric fields use -1 and string fields use an empty string to
    ''' mean "not set", and the attribute filter in DPFilterRecordList treats those as matching
    ''' anything.
    ''' </summary>
    Public Class DPFilterRecord
        Private sSeries As String
        Private sGlassIdentifier As String
        Private dWidth As Double
        Private dHeight As Double
        Private dPositiveDP As Double
        Private dNegativeDP As Double
        Private sGlassType As String
        Private sGlazingMethod As String
        Private sLiteThickness As String
        Private sMeetingRailType As String
        Private sSillType As String
        Private sTapcon As String
        Private sSMS As String
        Private iQtyOfAnchors As Integer
        Private dAvgAnchorSpacing As Double
        Private iRequiredAnchors As Integer
        Private iHSAnchors As Integer
        Private iJambAnchors As Integer
        Private iHeadAnchors As Integer

        ''' <summary>
        ''' Starts every field as unset (-1 or empty), so the filtering overload ignores a field
        ''' until it is given a positive or non-empty value.
        ''' </summary>
        Public Sub New()
            sSeries = ""
            sGlassIdentifier = ""
            dWidth = -1
            dHeight = -1
            dPositiveDP = -1
            dNegativeDP = -1
            sGlassType = ""
            sGlazingMethod = ""
            sLiteThickness = ""
            sMeetingRailType = ""
            sSillType = ""
            sTapcon = ""
            sSMS = ""
            iQtyOfAnchors = -1
            dAvgAnchorSpacing = -1
            iRequiredAnchors = -1
            iHSAnchors = -1
            iJambAnchors = -1
            iHeadAnchors = -1

        End Sub
        Public Property Series() As String
            Get
                Series = sSeries
            End Get
            Set(ByVal Value As String)
                sSeries = Value
            End Set
        End Property
        Public Property GlassIdentifier() As String
            Get
                GlassIdentifier = sGlassIdentifier
            End Get
            Set(ByVal Value As String)
                sGlassIdentifier = Value
            End Set
        End Property
        Public Property Width() As Double
            Get
                Width = dWidth
            End Get
            Set(ByVal Value As Double)
                dWidth = Value
            End Set
        End Property
        Public Property Height() As Double
            Get
                Height = dHeight
            End Get
            Set(ByVal Value As Double)
                dHeight = Value
            End Set
        End Property
        Public Property PositiveDP() As Double
            Get
                PositiveDP = dPositiveDP
            End Get
            Set(ByVal Value As Double)
                dPositiveDP = Value
            End Set
        End Property
        Public Property NegativeDP() As Double
            Get
                NegativeDP = dNegativeDP
            End Get
            Set(ByVal Value As Double)
                dNegativeDP = Value
            End Set
        End Property
        Public Property GlassType() As String
            Get
                GlassType = sGlassType
            End Get
            Set(ByVal Value As String)
                sGlassType = Value
            End Set
        End Property
        Public Property GlazingMethod() As String
            Get
                GlazingMethod = sGlazingMethod
            End Get
            Set(ByVal Value As String)
                sGlazingMethod = Value
            End Set
        End Property
        Public Property LiteThickness() As String
            Get
                LiteThickness = sLiteThickness
            End Get
            Set(ByVal Value As String)
                sLiteThickness = Value
            End Set
        End Property
        Public Property MeetingRailType() As String
            Get
                MeetingRailType = sMeetingRailType
            End Get
            Set(ByVal Value As String)
                sMeetingRailType = Value
            End Set
        End Property
        Public Property SillType() As String
            Get
                SillType = sSillType
            End Get
            Set(ByVal Value As String)
                sSillType = Value
            End Set
        End Property
        Public Property Tapcon() As String
            Get
                Tapcon = sTapcon
            End Get
            Set(ByVal Value As String)
                sTapcon = Value
            End Set
        End Property
        Public Property SMS() As String
            Get
                SMS = sSMS
            End Get
            Set(ByVal Value As String)
                sSMS = Value
            End Set
        End Property
        Public Property QtyOfAnchors() As Integer
            Get
                QtyOfAnchors = iQtyOfAnchors
            End Get
            Set(ByVal Value As Integer)
                iQtyOfAnchors = Value
            End Set
        End Property
        Public Property AvgAnchorSpacing() As Double
            Get
                AvgAnchorSpacing = dAvgAnchorSpacing
            End Get
            Set(ByVal Value As Double)
                dAvgAnchorSpacing = Value
            End Set
        End Property
        Public Property RequiredAnchors() As Integer
            Get
                RequiredAnchors = iRequiredAnchors
            End Get
            Set(ByVal Value As Integer)
                iRequiredAnchors = Value
            End Set
        End Property
        Public Property HSAnchors() As Integer
            Get
                HSAnchors = iHSAnchors
            End Get
            Set(ByVal Value As Integer)
                iHSAnchors = Value
            End Set
        End Property
        Public Property JambAnchors() As Integer
            Get
                JambAnchors = iJambAnchors
            End Get
            Set(ByVal Value As Integer)
                iJambAnchors = Value
            End Set
        End Property
        Public Property HeadAnchors() As Integer
            Get
                HeadAnchors = iHeadAnchors
            End Get
            Set(ByVal Value As Integer)
                iHeadAnchors = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' ArrayList of DPFilterRecord items with rating lookup and attribute filtering. Each query
    ''' returns a new list and leaves this one unchanged.
    ''' </summary>
    Public Class DPFilterRecordList
        Inherits ArrayList

        Default Overloads Property Item(ByVal index As Integer) As DPFilterRecord
            Get
                ' TryCast makes an element of any other type read as Nothing instead of throwing.
                Return TryCast(MyBase.Item(index), DPFilterRecord)
            End Get
            Set(ByVal Value As DPFilterRecord)
                MyBase.Item(index) = Value
            End Set
        End Property

        Public Overloads Function Add(ByVal value As DPFilterRecord) As Integer
            Return MyBase.Add(value)
        End Function

        ''' <summary>
        ''' Rounds each requested rating to a rating present in the list in the chosen direction,
        ''' replaces the result with the requested value itself when some record has it exactly, and
        ''' returns every record whose positive and negative ratings both equal the resulting pair.
        ''' </summary>
        Public Function GetClosestDPFilters(ByVal SourcePositiveDP As Double, ByVal SourceNegativeDP As Double, ByVal RoundingDirection As RoundDirection) As DPFilterRecordList

            Dim oResultsList As New DPFilterRecordList
            Dim dAllNegativeDPValues As Double()
            Dim dAllPositiveDPValues As Double()
            dAllPositiveDPValues = GetAllPositiveDPValues()
            dAllNegativeDPValues = GetAllNegativeDPValues()
            ' Sorting is what the rounding scans depend on. Duplicate ratings and unset -1 values
            ' stay in the arrays.
            Array.Sort(dAllPositiveDPValues)
            Array.Sort(dAllNegativeDPValues)
            ' Sentinel meaning "no rating chosen". With an empty list, or no rating in range, it
            ' stays 999999, and usually no record matches.
            Dim dNegativeDP As Double = 999999
            Dim dPositiveDP As Double = 999999
            Dim iLCV2 As Integer
            Dim iLCV1 As Integer
            Dim iLCV7 As Integer
            Dim iLCV6 As Integer
            Dim iLCV5 As Integer
            Dim iLCV4 As Integer
            Dim iLCV3 As Integer
            Dim tempDPFilterRecord As DPFilterRecord
            Dim tempDPFilterRecord1 As DPFilterRecord

            Select Case RoundingDirection
                ' Example with ratings 10, 20, 30: a source of 25 stops at 30 and takes 20. A
                ' source of 5 stops at 20 and takes 10, so a source below every rating still gets
                ' the smallest. A source above 30 takes 30.
                Case RoundDirection.rdDown
                    For iLCV2 = 0 To UBound(dAllNegativeDPValues)
                        If SourceNegativeDP > dAllNegativeDPValues(UBound(dAllNegativeDPValues)) Then
                            dNegativeDP = dAllNegativeDPValues(UBound(dAllNegativeDPValues))
                        ElseIf SourceNegativeDP <= dAllNegativeDPValues(iLCV2) AndAlso iLCV2 > 0 Then
                            dNegativeDP = dAllNegativeDPValues(iLCV2 - 1)
                            Exit For
                        End If
                    Next

                    For iLCV1 = 0 To UBound(dAllPositiveDPValues)
                        If SourcePositiveDP > dAllPositiveDPValues(UBound(dAllPositiveDPValues)) Then
                            dPositiveDP = dAllPositiveDPValues(UBound(dAllPositiveDPValues))
                        ElseIf SourcePositiveDP <= dAllPositiveDPValues(iLCV1) AndAlso iLCV1 > 0 Then
                            dPositiveDP = dAllPositiveDPValues(iLCV1 - 1)
                            Exit For
                        End If
                    Next

                ' Takes the first sorted rating at or above the source. A source above every
                ' rating leaves 999999.
                Case RoundDirection.rdUp
                    For iLCV7 = 0 To UBound(dAllNegativeDPValues)
                        If dAllNegativeDPValues(iLCV7) >= SourceNegativeDP Then
                            dNegativeDP = dAllNegativeDPValues(iLCV7)
                            Exit For
                        End If
                    Next
                    For iLCV6 = 0 To UBound(dAllPositiveDPValues)
                        If dAllPositiveDPValues(iLCV6) >= SourcePositiveDP Then
                            dPositiveDP = dAllPositiveDPValues(iLCV6)
                            Exit For
                        End If
                    Next

                ' Chooses whichever neighbouring rating is closer, with ties going to the lower
                ' one because the comparison is strict. Example with 10, 20, 30: source 16 gives
                ' 20 (6 > 4), and source 15 gives 10 (5 is not > 5).
                Case RoundDirection.rdNearest
                    For iLCV5 = 0 To UBound(dAllNegativeDPValues)
                        ' A source below the smallest rating takes the smallest.
                        If iLCV5 = 0 Then
                            If SourceNegativeDP < dAllNegativeDPValues(iLCV5) Then
                                dNegativeDP = dAllNegativeDPValues(iLCV5)
                                Exit For
                            End If
                        ElseIf iLCV5 = UBound(dAllNegativeDPValues) AndAlso SourceNegativeDP > dAllNegativeDPValues(iLCV5) Then
                            dNegativeDP = dAllNegativeDPValues(iLCV5)
                            Exit For
                        Else
                            If dAllNegativeDPValues(iLCV5) > SourceNegativeDP Then
                                ' The first rating above the source is compared with the one
                                ' before it. A source equal to a rating gives distance 0 to that
                                ' lower neighbour, so the equal rating is kept.
                                If SourceNegativeDP - dAllNegativeDPValues(iLCV5 - 1) > dAllNegativeDPValues(iLCV5) - SourceNegativeDP Then
                                    dNegativeDP = dAllNegativeDPValues(iLCV5)
                                Else
                                    dNegativeDP = dAllNegativeDPValues(iLCV5 - 1)
                                End If
                                Exit For
                            End If
                        End If
                    Next

                    ' Same nearest-rating scan as above, applied to the positive ratings.
                    For iLCV4 = 0 To UBound(dAllPositiveDPValues)
                        If iLCV4 = 0 Then
                            If SourcePositiveDP < dAllPositiveDPValues(iLCV4) Then
                                dPositiveDP = dAllPositiveDPValues(iLCV4)
                                Exit For
                            End If
                        ElseIf iLCV4 = UBound(dAllPositiveDPValues) AndAlso SourcePositiveDP > dAllPositiveDPValues(iLCV4) Then
                            dPositiveDP = dAllPositiveDPValues(iLCV4)
                            Exit For
                        Else
                            If dAllPositiveDPValues(iLCV4) > SourcePositiveDP Then
                                If SourcePositiveDP - dAllPositiveDPValues(iLCV4 - 1) > dAllPositiveDPValues(iLCV4) - SourcePositiveDP Then
                                    dPositiveDP = dAllPositiveDPValues(iLCV4)
                                Else
                                    dPositiveDP = dAllPositiveDPValues(iLCV4 - 1)
                                End If
                                Exit For
                            End If
                        End If
                    Next

            End Select

            ' If any record carries exactly the requested rating, that value replaces the rounded
            ' one, whichever direction was chosen.
            For Each tempDPFilterRecord In Me
                If tempDPFilterRecord.PositiveDP = SourcePositiveDP Then
                    dPositiveDP = tempDPFilterRecord.PositiveDP
                End If
                If tempDPFilterRecord.NegativeDP = SourceNegativeDP Then
                    dNegativeDP = tempDPFilterRecord.NegativeDP
                End If
            Next

            ' Both ratings must match the chosen pair, so records whose ratings were rounded
            ' separately may share no row, which gives an empty result.
            For Each tempDPFilterRecord In Me
                If tempDPFilterRecord.PositiveDP = dPositiveDP And tempDPFilterRecord.NegativeDP = dNegativeDP Then
                    oResultsList.Add(tempDPFilterRecord)
                End If
            Next
            Return oResultsList

        End Function

        ''' <summary>
        ''' Keeps the records whose negative rating is at or above the requested one, in list order.
        ''' </summary>
        Public Function GetValidDPFilters(ByVal SourcePositiveDP As Double, ByVal SourceNegativeDP As Double) As DPFilterRecordList

            Dim oResultsList As New DPFilterRecordList
            Dim tempDPFilterRecord As DPFilterRecord

            For Each tempDPFilterRecord In Me
                If tempDPFilterRecord.NegativeDP >= SourceNegativeDP Then
                    oResultsList.Add(tempDPFilterRecord)
                End If
            Next

            Return oResultsList

        End Function

        ''' <summary>
        ''' Narrows the rating-valid records to those whose GlassIdentifier equals the given string
        ''' exactly.
        ''' </summary>
        Public Function GetValidDPFilters(ByVal IdentifierString As String, ByVal SourcePositiveDP As Double, ByVal SourceNegativeDP As Double) As DPFilterRecordList

            Dim oResultsList As New DPFilterRecordList
            Dim tempDPFilterRecord As DPFilterRecord

            Dim tempDPRecordList As DPFilterRecordList = GetValidDPFilters(SourcePositiveDP, SourceNegativeDP)
            For Each tempDPFilterRecord In tempDPRecordList
                If tempDPFilterRecord.GlassIdentifier = IdentifierString Then
                    oResultsList.Add(tempDPFilterRecord)
                End If
            Next

            Return oResultsList

        End Function

        ''' <summary>
        ''' Starts from the rating-valid records and drops any record that disagrees with the source
        ''' record on a field set in both. Example: a source width of 36 rejects a record of width
        ''' 40 but keeps one of width -1. Series and GlassIdentifier are not compared.
        ''' </summary>
        Public Function GetValidDPFilters(ByVal SourceFilteringRecord As DPFilterRecord, ByVal SourcePositiveDP As Double, ByVal SourceNegativeDP As Double) As DPFilterRecordList

            Dim blnValidFilter As Boolean
            Dim oResultsList As New DPFilterRecordList
            Dim tempDPFilterRecord As DPFilterRecord

            For Each tempDPFilterRecord In GetValidDPFilters(SourcePositiveDP, SourceNegativeDP)
                blnValidFilter = True
                ' Each check applies only when both values are positive, so unset -1 values on
                ' either side act as wildcards.
                If SourceFilteringRecord.Width > 0 And tempDPFilterRecord.Width > 0 Then
                    If SourceFilteringRecord.Width <> tempDPFilterRecord.Width Then blnValidFilter = False
                End If
                If SourceFilteringRecord.Height > 0 And tempDPFilterRecord.Height > 0 Then
                    If SourceFilteringRecord.Height <> tempDPFilterRecord.Height Then blnValidFilter = False
                End If
                If SourceFilteringRecord.PositiveDP > 0 And tempDPFilterRecord.PositiveDP > 0 Then
                    If SourceFilteringRecord.PositiveDP <> tempDPFilterRecord.PositiveDP Then blnValidFilter = False
                End If
                If SourceFilteringRecord.NegativeDP > 0 And tempDPFilterRecord.NegativeDP > 0 Then
                    If SourceFilteringRecord.NegativeDP <> tempDPFilterRecord.NegativeDP Then blnValidFilter = False
                End If
                ' String fields act as wildcards when empty on either side. Otherwise they must be
                ' equal.
                If SourceFilteringRecord.GlassType.Length > 0 And tempDPFilterRecord.GlassType.Length > 0 Then
                    If SourceFilteringRecord.GlassType <> tempDPFilterRecord.GlassType Then blnValidFilter = False
                End If
                If SourceFilteringRecord.GlazingMethod.Length > 0 And tempDPFilterRecord.GlazingMethod.Length > 0 Then
                    If SourceFilteringRecord.GlazingMethod <> tempDPFilterRecord.GlazingMethod Then blnValidFilter = False
                End If
                If SourceFilteringRecord.LiteThickness.Length > 0 And tempDPFilterRecord.LiteThickness.Length > 0 Then
                    If SourceFilteringRecord.LiteThickness <> tempDPFilterRecord.LiteThickness Then blnValidFilter = False
                End If
                If SourceFilteringRecord.MeetingRailType.Length > 0 And tempDPFilterRecord.MeetingRailType.Length > 0 Then
                    If SourceFilteringRecord.MeetingRailType <> tempDPFilterRecord.MeetingRailType Then blnValidFilter = False
                End If
                If SourceFilteringRecord.SillType.Length > 0 And tempDPFilterRecord.SillType.Length > 0 Then
                    If SourceFilteringRecord.SillType <> tempDPFilterRecord.SillType Then blnValidFilter = False
                End If
                If SourceFilteringRecord.Tapcon.Length > 0 And tempDPFilterRecord.Tapcon.Length > 0 Then
                    If SourceFilteringRecord.Tapcon <> tempDPFilterRecord.Tapcon Then blnValidFilter = False
                End If
                If SourceFilteringRecord.SMS.Length > 0 And tempDPFilterRecord.SMS.Length > 0 Then
                    If SourceFilteringRecord.SMS <> tempDPFilterRecord.SMS Then blnValidFilter = False
                End If
                If SourceFilteringRecord.QtyOfAnchors > 0 And tempDPFilterRecord.QtyOfAnchors > 0 Then
                    If SourceFilteringRecord.QtyOfAnchors <> tempDPFilterRecord.QtyOfAnchors Then blnValidFilter = False
                End If
                If SourceFilteringRecord.AvgAnchorSpacing > 0 And tempDPFilterRecord.AvgAnchorSpacing > 0 Then
                    If SourceFilteringRecord.AvgAnchorSpacing <> tempDPFilterRecord.AvgAnchorSpacing Then blnValidFilter = False
                End If
                If SourceFilteringRecord.RequiredAnchors > 0 And tempDPFilterRecord.RequiredAnchors > 0 Then
                    If SourceFilteringRecord.RequiredAnchors <> tempDPFilterRecord.RequiredAnchors Then blnValidFilter = False
                End If
                If SourceFilteringRecord.HSAnchors > 0 And tempDPFilterRecord.HSAnchors > 0 Then
                    If SourceFilteringRecord.HSAnchors <> tempDPFilterRecord.HSAnchors Then blnValidFilter = False
                End If
                If SourceFilteringRecord.JambAnchors > 0 And tempDPFilterRecord.JambAnchors > 0 Then
                    If SourceFilteringRecord.JambAnchors <> tempDPFilterRecord.JambAnchors Then blnValidFilter = False
                End If
                If SourceFilteringRecord.HeadAnchors > 0 And tempDPFilterRecord.HeadAnchors > 0 Then
                    If SourceFilteringRecord.HeadAnchors <> tempDPFilterRecord.HeadAnchors Then blnValidFilter = False
                End If

                ' The flag starts True for each record, so a record is rejected only when at least
                ' one compared field differed.
                If blnValidFilter Then
                    oResultsList.Add(tempDPFilterRecord)
                End If

            Next

            Return oResultsList

        End Function

        ''' <summary>
        ''' One positive rating per record, in list order, including unset -1 values.
        ''' GetClosestDPFilters sorts the copy it gets.
        ''' </summary>
        Public Function GetAllPositiveDPValues() As Double()

            ' An empty list gives an upper bound of -1, which produces an empty array, so callers'
            ' loops do not run.
            Dim dResultsArray(Count() - 1) As Double
            Dim iLCV As Integer

            For iLCV = 0 To Count() - 1
                dResultsArray(iLCV) = Item(iLCV).PositiveDP
            Next

            Return dResultsArray

        End Function

        ''' <summary>
        ''' Negative-rating counterpart of GetAllPositiveDPValues, with the same order and the same
        ''' empty-list behaviour.
        ''' </summary>
        Public Function GetAllNegativeDPValues() As Double()

            Dim dResultsArray(Count() - 1) As Double
            Dim iLCV As Integer

            For iLCV = 0 To Count() - 1
                dResultsArray(iLCV) = Item(iLCV).NegativeDP
            Next

            Return dResultsArray

        End Function

        ''' <summary>
        ''' Returns the distinct values of one attribute in the order they are first seen. Unset
        ''' values such as -1 or an empty string are included like any other value.
        ''' </summary>
        Public Function GetUniqueFilterProperties(ByVal PropertyName As DPFilterRecordAttributes) As Object()

            Dim tempOutputArrayList As New ArrayList
            Dim PropertyValue As Object = Nothing
            Dim tempDPFilterRecord As DPFilterRecord

            For Each tempDPFilterRecord In Me
                Select Case PropertyName
                    Case DPFilterRecordAttributes.Width
                        PropertyValue = tempDPFilterRecord.Width
                    Case DPFilterRecordAttributes.Height
                        PropertyValue = tempDPFilterRecord.Height
                    Case DPFilterRecordAttributes.GlazingMethod
                        PropertyValue = tempDPFilterRecord.GlazingMethod
                    Case DPFilterRecordAttributes.GlassType
                        PropertyValue = tempDPFilterRecord.GlassType
                    Case DPFilterRecordAttributes.LiteThickness
                        PropertyValue = tempDPFilterRecord.LiteThickness
                    Case DPFilterRecordAttributes.MeetingRailType
                        PropertyValue = tempDPFilterRecord.MeetingRailType
                    Case DPFilterRecordAttributes.SillType
                        PropertyValue = tempDPFilterRecord.SillType
                End Select
                ' PropertyValue is assigned only inside the Select, so an attribute outside the
                ' seven handled cases leaves it Nothing and yields an empty array.
                ' ArrayList.Contains compares with Equals, so boxed numbers with the same value
                ' count as duplicates.
                If Not IsNothing(PropertyValue) Then
                    If Not tempOutputArrayList.Contains(PropertyValue) Then
                        tempOutputArrayList.Add(PropertyValue)

                    End If
                End If
            Next

            Return tempOutputArrayList.ToArray

        End Function

    End Class

End Class
