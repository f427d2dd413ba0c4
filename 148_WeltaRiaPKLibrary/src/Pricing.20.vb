' Supplies pricing helpers for the partial Pricing class. It defines enums for discount kinds,
' glass types and add-ons, door glass makers, bucket levels and door sides, plus two cloneable
' structures that carry discount and upcharge bucket data. A slider check scans every window of a
' VSACommon for one of three sliding-door product types. A stock-size check reads the window's
' frame dimensions and adjusts them for some series, or reads its glass dimensions for others. It
' then compares them with fixed size lists chosen by series, product type and operating-panel
' layout, and returns True on the first exact match and False otherwise.
Imports System.Data.SqlClient
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKLibrary.Utilities
Imports WeltaRia.ClassPricing
Imports ZALDETIA.CommonLibrary.CommonMiscRoutines
Partial Public Class Pricing
    Inherits GeneratedScript_Pricing


    ''' <summary>
    ''' Values are explicit except projects and showroom, which follow LowE and so take 13 and 14;
    ''' the values therefore fall into the groups 1, 11 to 14, 21 and 31.
    ''' </summary>
    Private Enum WindowCustomDiscount
        Flyer = 1
        Booking = 11
        LowE = 12
        projects
        showroom
        Promo = 21
        Other = 31
    End Enum
    ''' <summary>
    ''' The tens digit separates tempered (0 to 2) from non-tempered (10 to 12), and the units digit
    ''' picks clear, LowE or triple LowE, so the same coating differs by exactly 10 between groups,
    ''' e.g. Tempered_ClearLowE is 1 and NonTempered_ClearLowE is 11.
    ''' </summary>
    Private Enum IGPGlassType
        Tempered_Clear = 0
        Tempered_ClearLowE = 1
        Tempered_ClearTripleLowE = 2
        NonTempered_Clear = 10
        NonTempered_ClearLowE = 11
        NonTempered_ClearTripleLowE = 12
    End Enum
    Private Enum IGPGlassGlazingAddon
        GreyBronze = 1
        Pinhead = 2
        Sandblast = 3
        GlueChip = 4
    End Enum
    ''' <summary>
    ''' Every value is explicit, so listing order does not set them: VerreSelect is 5 although it is
    ''' listed after ODL at 6, and Undefined stands apart at 99.
    ''' </summary>
    Public Enum DoorGlassManufacturer
        NoGlass = 0
        Standard = 1
        Novatech = 2
        Trimelite = 3
        Masonite = 4
        ODL = 6
        VerreSelect = 5
        VitreArt = 7
        Fusion = 8
        Undefined = 99
    End Enum
    '
    ' enum to be us by bucket levels.....
    '
    Public Enum BucketLevelsEnum
        ''' <summary>
        ''' NONE is 0, which is also the value an unassigned variable of this enum type holds.
        ''' </summary>
        NONE = 0                ' do not set for any
        EVERYONE = 1 ' default to top most level
        REGION = 2
        GROUP_REGION = 3
        CUSTOMER = 4
    End Enum

    ''' <summary>
    ''' BOTH is 0, so an unset DoorSideEnum variable reads as BOTH.
    ''' </summary>
    Public Enum DoorSideEnum
        BOTH = 0 'Glass Grille
        EXTERIOR = 1
        INTERIOR = 2
    End Enum

    ''' <summary>
    ''' to deal with the bucket structure
    ''' </summary>
    Public Structure BucketStruc
        Implements ICloneable

        Public DiscountName As String
        ''' <summary>
        ''' Level is a plain Integer rather than a BucketLevelsEnum, so callers may store any
        ''' integer here.
        ''' </summary>
        Public Level As Integer
        Public Bucket As ZALDETIA.CommonLibrary.DiscountBucket
        ''' <summary>
        ''' Filter text kept with the bucket; the two shorter constructors leave it as an empty
        ''' string.
        ''' </summary>
        Public BucketFilters As String
        Public OriginalDiscountPercentage As Single

        ''' <summary>
        ''' Shortest form: chains through the next constructor with empty filters and a 0
        ''' percentage, which in turn supplies an empty discount name.
        ''' </summary>
        Sub New(ByVal Level As Integer, ByVal Bucket As ZALDETIA.CommonLibrary.DiscountBucket)
            Me.New(Level, Bucket, "", 0)
        End Sub

        Sub New(ByVal Level As Integer, ByVal Bucket As ZALDETIA.CommonLibrary.DiscountBucket, _
                                    ByVal BucketFilters As String, _
                                    ByVal OriginalDiscountPercentage As Single)
            Me.New("", Level, Bucket, BucketFilters, OriginalDiscountPercentage)
        End Sub
        ''' <summary>
        ''' Every constructor chain ends here, and this one assigns all five fields from its
        ''' arguments.
        ''' </summary>
        Sub New(ByVal DiscountName As String, ByVal Level As Integer, ByVal Bucket As ZALDETIA.CommonLibrary.DiscountBucket, _
                            ByVal BucketFilters As String, _
                            ByVal OriginalDiscountPercentage As Single)
            Me.DiscountName = DiscountName
            Me.Level = Level
            Me.Bucket = Bucket
            Me.BucketFilters = BucketFilters
            Me.OriginalDiscountPercentage = OriginalDiscountPercentage
        End Sub
        ''' <summary>
        ''' MemberwiseClone copies each field of the boxed value, and the result is returned boxed
        ''' as Object, so assigning to the clone's fields does not change the original; the copy is
        ''' shallow, so a field holding a reference type still points to the same object.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return CType(Me.MemberwiseClone(), BucketStruc)
        End Function
    End Structure

    ''' <summary>
    ''' bucket structure for upcharge
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure UpchargeBucketStruc
        Implements ICloneable

        ''' <summary>
        ''' Mirrors BucketStruc without a name, bucket object or original percentage, carrying only
        ''' a level, filter text and an upcharge percentage.
        ''' </summary>
        Public Level As Integer
        Public BucketFilters As String
        Public UpchargePercentage As Single

        ''' <summary>
        ''' Chains to the full constructor with empty filters and a 0 upcharge percentage.
        ''' </summary>
        Sub New(ByVal Level As Integer)
            Me.New(Level, "", 0)
        End Sub

        Sub New(ByVal Level As Integer, ByVal BucketFilters As String, _
                                    ByVal UpchargePercentage As Single)
            Me.Level = Level
            Me.BucketFilters = BucketFilters
            Me.UpchargePercentage = UpchargePercentage
        End Sub
        ''' <summary>
        ''' Same shallow copy as BucketStruc.Clone: each field is copied into a new boxed value.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return CType(Me.MemberwiseClone(), UpchargeBucketStruc)
        End Function
    End Structure
    ''' <summary>
    ''' The Obsolete attribute directs callers to CSSharedFunctions.IsThisASliderDoor; this copy is
    ''' private to Pricing.
    ''' </summary>
    <Obsolete("Use CSSharedFunctions.IsThisASliderDoor() instead.")> _
    Private Function IsThisASliderDoor(ByVal oCommon As VSACommon) As Boolean
        Dim bResult As Boolean = False
        ' Any exception raised while reading the windows is caught and discarded, so the method
        ' returns whatever bResult held at that moment, True only if a matching window was seen
        ' before the exception.
        Try
            ' A null VSACommon, a null window collection or an empty one skips the loop and
            ' returns False.
            If Not oCommon Is Nothing AndAlso Not oCommon.Windows Is Nothing _
                AndAlso oCommon.Windows.Count > 0 Then
                ' The loop does not stop at the first match; the result is True if any window is
                ' one of the three sliding-door types, e.g. two windows where only the second is
                ' SlidingDoorTemperedAmerican47 still gives True.
                For Each oWindow As Window In oCommon.Windows
                    If oWindow.ProductType = ProductTypes.SlidingDoorTemperedAmerican _
                        OrElse oWindow.ProductType = ProductTypes.SlidingDoorTemperedAmerican47 _
                        OrElse oWindow.ProductType = ProductTypes.SlidingDoorTemperedAmerican55 Then
                        bResult = True
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' To check if the window is an IGLOO stock size. 
    ''' OXO means only add a quadrant if the total frame width is greater than it nominal size. 
    ''' XOX means add a quadrant everytime.
    ''' Other lists are available as customer makes more requests.
    ''' </summary>
    ''' <param name="Params"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsIGLOOStockSize(ByVal Params As NonCS_Pricing.CustomPricingConditionParam) As Object
        ' Every size in the lists below is a whole number of sixteenths, which a Single holds
        ' exactly, so the equality tests further down only match measurements that are exact
        ' sixteenths.
        Dim dWidth As Single = GetFrameDimension(Params.Window, "Frame Width")
        Dim dHeight As Single = GetFrameDimension(Params.Window, "Frame Height")
        ' XOX stays the default when the window has no operating-panel question or its answer is
        ' anything other than the two center-panel answers.
        Dim strWindow_Type As String = "XOX" 'Operating Panel = none, add on each side
        ' Only the question is checked for Nothing; the Unit Type group is indexed without a
        ' check.
        If Params.Window.QuestionGroups("Unit Type").Questions("Operating Panel (Exterior View)") IsNot Nothing Then 'valid in SEB clad doors
            ' Or evaluates both comparisons; either center-panel answer, left or right, switches
            ' the layout to OXO.
            If Params.Window.QuestionGroups("Unit Type").Questions("Operating Panel (Exterior View)").CurrentAnswerBackendName = "Center Panel Operating Left" Or _
                Params.Window.QuestionGroups("Unit Type").Questions("Operating Panel (Exterior View)").CurrentAnswerBackendName = "Center Panel Operating Right" Then
                strWindow_Type = "OXO" ' Operating Panel = left/right, add one width and height.
            End If
        End If
        ' Adjusts frame dimensions for two series before any list is consulted. Worked example: a
        ' Modern Enda OXO door of product SlidingDoorTemperedAmerican55 gets width + 0.125 +
        ' 0.0625 + 0.0625 = +0.25 and height - 0.3125, so a frame width of 116 becomes 116.25.
        Select Case Params.Window.SeriesID
            Case LibrarySeries.ModernEndaBalanced, LibrarySeries.ModernEndaUnBalanced 'Modified on Jan 4 2011. Refer to PKS-1152.
                dWidth = dWidth + 0.125 'add 1/8
                ' 5 / 16 is Double division giving 0.3125; the Double result is narrowed back into
                ' the Single, and 0.3125 survives exactly.
                dHeight = dHeight - (5 / 16) ' subtract 5/16 = .3125
                If strWindow_Type = "OXO" Then dWidth = dWidth + (1 / 16) ' add 1/16
                If Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican55 Then dWidth = dWidth + (1 / 16)
            ' Delight gets the same 1/8 width and 5/16 height adjustment as Modern Enda, but no
            ' extra sixteenth for OXO or for the 55 product.
            Case LibrarySeries.DelightBalanced, LibrarySeries.DelightUnBalanced
                dWidth = dWidth + 0.125 'add 1/8
                dHeight = dHeight - (5 / 16) ' subtract 5/16 = .3125
        End Select

        'Depending on product, Drawing is either not well centered, modify rounding differences, or returns different glass dimensions.
        Select Case Params.Window.SeriesID
            ' Revolution sizes are keyed first by product type; any other product type falls
            ' through to the final Return False.
            Case LibrarySeries.RevolutionBalanced, LibrarySeries.RevolutionUnBalanced
                If Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican Then
                    ' Each line returns True on one exact width and height pair; not every width
                    ' is listed with the 95.375 height, e.g. 58.5 and 83.375 only pair with
                    ' 79.1875 and 81.1875.
                    If dWidth = 58.5 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 58.5 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 59.375 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 59.375 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 59.375 AndAlso dHeight = 95.375 Then Return True
                    If dWidth = 70.375 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 70.375 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 70.375 AndAlso dHeight = 95.375 Then Return True
                    If dWidth = 83.375 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 83.375 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 94.25 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 94.25 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 94.25 AndAlso dHeight = 95.375 Then Return True
                ElseIf Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican47 Then
                    ' For the 47 product the OXO list is the XOX list shifted by 1.4375, e.g.
                    ' 87.6875 becomes 89.125 and 140 becomes 141.4375, while the heights stay the
                    ' same.
                    If strWindow_Type = "XOX" Then
                        If dWidth = 87.6875 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 87.6875 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 87.6875 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 104.1875 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 104.1875 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 104.1875 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 123.6875 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 123.6875 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 140 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 140 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 140 AndAlso dHeight = 95.375 Then Return True
                    Else
                        If dWidth = 89.125 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 89.125 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 89.125 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 105.625 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 105.625 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 105.625 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 125.125 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 125.125 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 141.4375 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 141.4375 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 141.4375 AndAlso dHeight = 95.375 Then Return True
                    End If
                ElseIf Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican55 Then
                    If dWidth = 116.1875 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 116.1875 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 116.1875 AndAlso dHeight = 95.375 Then Return True
                    If dWidth = 138.1875 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 138.1875 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 138.1875 AndAlso dHeight = 95.375 Then Return True
                End If
            ' Modern Enda compares glass dimensions from CalcGlassHeight and CalcGlassWidth
            ' instead of the frame values; the height picks a width list, and the 87.8125 height
            ' accepts only three of the five widths.
            Case LibrarySeries.ModernEndaBalanced, LibrarySeries.ModernEndaUnBalanced '21 =Modern Enda UnBalanced, 22 = Modern Enda Balanced
                Dim glass_height As Single = CalcGlassHeight(Params.Window)
                Dim glass_width As Single = CalcGlassWidth(Params.Window)
                ' Select Case on a Single against literal cases needs an exact match; a glass
                ' height of 71.6 misses every case and reaches the final Return False.
                Select Case glass_height
                    Case 71.625
                        Select Case glass_width
                            Case 25.9375, 26.375, 31.875, 38.375, 43.8125 : Return True
                        End Select
                    Case 73.125
                        Select Case glass_width
                            Case 25.9375, 26.375, 31.875, 38.375, 43.8125 : Return True
                        End Select

                    Case 73.625
                        Select Case glass_width
                            Case 25.9375, 26.375, 31.875, 38.375, 43.8125 : Return True
                        End Select
                    Case 87.8125

                        Select Case glass_width
                            Case 26.375, 31.875, 43.8125 : Return True
                        End Select
                End Select
            ' Delight also matches on glass size; heights 71.0625 and 71.5625 accept four widths,
            ' while 69.5625 and 85.75 leave out 36.1875. The height cases are unsorted, which does
            ' not affect matching.
            Case LibrarySeries.DelightBalanced, LibrarySeries.DelightUnBalanced 'Delight Modified on Jan 04 2011. Refer to PKS-1152.
                Dim glass_height As Single = CalcGlassHeight(Params.Window)
                Dim glass_width As Single = CalcGlassWidth(Params.Window)
                Select Case glass_height
                    Case 71.0625
                        Select Case glass_width
                            Case 24.1875, 29.6875, 36.1875, 41.625 : Return True
                        End Select
                    Case 71.5625
                        Select Case glass_width
                            Case 24.1875, 29.6875, 36.1875, 41.625 : Return True
                        End Select
                    Case 69.5625
                        Select Case glass_width
                            Case 24.1875, 29.6875, 41.625 : Return True
                        End Select
                    Case 85.75
                        Select Case glass_width
                            Case 24.1875, 29.6875, 41.625 : Return True
                        End Select
                End Select
            ' The three Igloo series share one table; for the 47 product the OXO widths are the
            ' XOX widths plus 4, e.g. 86.125 becomes 90.125, and every 47 width here, in either
            ' layout, accepts the 95.375 height.
            Case LibrarySeries.Igloo, LibrarySeries.IglooSeries, LibrarySeries.IglooDeluxe 'to Add Optional Side Lites
                ' Igloo's plain product list starts at 59.375 and has no 58.5 width, unlike
                ' Revolution's.
                If Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican Then
                    If dWidth = 59.375 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 59.375 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 59.375 AndAlso dHeight = 95.375 Then Return True
                    If dWidth = 70.375 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 70.375 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 70.375 AndAlso dHeight = 95.375 Then Return True
                    If dWidth = 83.375 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 83.375 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 94.25 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 94.25 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 94.25 AndAlso dHeight = 95.375 Then Return True
                ElseIf Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican47 Then
                    If strWindow_Type = "XOX" Then
                        If dWidth = 86.125 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 86.125 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 86.125 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 102.625 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 102.625 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 102.625 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 122.125 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 122.125 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 122.125 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 138.4375 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 138.4375 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 138.4375 AndAlso dHeight = 95.375 Then Return True
                    Else
                        If dWidth = 90.125 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 90.125 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 90.125 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 106.625 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 106.625 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 106.625 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 126.125 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 126.125 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 126.125 AndAlso dHeight = 95.375 Then Return True
                        If dWidth = 142.4375 AndAlso dHeight = 79.1875 Then Return True
                        If dWidth = 142.4375 AndAlso dHeight = 81.1875 Then Return True
                        If dWidth = 142.4375 AndAlso dHeight = 95.375 Then Return True
                    End If
                ElseIf Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican55 Then
                    ' This 55 list is identical, value for value, to Revolution's 55 list.
                    If dWidth = 116.1875 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 116.1875 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 116.1875 AndAlso dHeight = 95.375 Then Return True
                    If dWidth = 138.1875 AndAlso dHeight = 79.1875 Then Return True
                    If dWidth = 138.1875 AndAlso dHeight = 81.1875 Then Return True
                    If dWidth = 138.1875 AndAlso dHeight = 95.375 Then Return True
                End If
            ' Landmark heights are 79, 81 and 95.1875, each 0.1875 below the Revolution and Igloo
            ' heights, and none of its lists depends on the XOX or OXO layout.
            Case LibrarySeries.LandmarkModelSeries '18
                If Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican Then
                    If dWidth = 58.125 AndAlso dHeight = 79 Then Return True
                    If dWidth = 58.125 AndAlso dHeight = 81 Then Return True
                    If dWidth = 59 AndAlso dHeight = 79 Then Return True
                    If dWidth = 59 AndAlso dHeight = 81 Then Return True
                    If dWidth = 59 AndAlso dHeight = 95.1875 Then Return True
                    If dWidth = 70 AndAlso dHeight = 79 Then Return True
                    If dWidth = 70 AndAlso dHeight = 81 Then Return True
                    If dWidth = 70 AndAlso dHeight = 95.1875 Then Return True
                    If dWidth = 83 AndAlso dHeight = 79 Then Return True
                    If dWidth = 83 AndAlso dHeight = 81 Then Return True
                    If dWidth = 93.875 AndAlso dHeight = 79 Then Return True
                    If dWidth = 93.875 AndAlso dHeight = 81 Then Return True
                    If dWidth = 93.875 AndAlso dHeight = 95.1875 Then Return True
                ElseIf Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican47 Then
                    ' The 122.0625 width matches only the 79 and 81 heights.
                    If dWidth = 102.5625 AndAlso dHeight = 79 Then Return True
                    If dWidth = 102.5625 AndAlso dHeight = 81 Then Return True
                    If dWidth = 102.5625 AndAlso dHeight = 95.1875 Then Return True
                    If dWidth = 122.0625 AndAlso dHeight = 79 Then Return True
                    If dWidth = 122.0625 AndAlso dHeight = 81 Then Return True
                    If dWidth = 138.375 AndAlso dHeight = 79 Then Return True
                    If dWidth = 138.375 AndAlso dHeight = 81 Then Return True
                    If dWidth = 138.375 AndAlso dHeight = 95.1875 Then Return True
                ElseIf Params.Window.ProductType = ProductTypes.SlidingDoorTemperedAmerican55 Then
                    ' The 55 widths 116.5 and 138.5 are each 0.3125 above the Revolution and Igloo
                    ' 55 widths.
                    If dWidth = 116.5 AndAlso dHeight = 79 Then Return True
                    If dWidth = 116.5 AndAlso dHeight = 81 Then Return True
                    If dWidth = 116.5 AndAlso dHeight = 95.1875 Then Return True
                    If dWidth = 138.5 AndAlso dHeight = 79 Then Return True
                    If dWidth = 138.5 AndAlso dHeight = 81 Then Return True
                    If dWidth = 138.5 AndAlso dHeight = 95.1875 Then Return True
                End If
        End Select
        ' Reached for series outside the cases above, product types other than the three
        ' sliding-door types, or dimensions absent from every list; the Boolean is returned boxed
        ' in the Object result, like the True values above.
        Return False
    End Function
End Class
