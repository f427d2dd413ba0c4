' Keeps the overall and per-unit dimensions of a bow windowset consistent with one another. The
' windowset constructor copies them in, and each property setter stores one value and runs
' RecalculateProperties to derive the rest from it. ApplyPropertiesToWindowset then writes them
' back. Per-unit values sit in four arrays indexed by each window's position in the Windows
' collection, so reading and writing back depend on that order matching. Widths are derived by
' trigonometry from the angle of deflection, with each unit's angle set by its distance from a
' centre position; heights are copied across units, and every recalculation ends with a log entry.
Imports WeltaRia
Imports System.Math
Imports ZALDETIA.ClassLibrary.StatusReportingHelpers
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.SharedLibrary

Public Class BowCalculationProperties

    'Dimensions which define the Bow.
    'Calculations are in milimeters
    Private oCalculationOptions As BowCalculationOptions
    ''' <summary>
    ''' Count of units across the bow; the width loops run from 0 to iNumberWide - 1 over the unit
    ''' arrays, so it must not exceed their length or the indexing throws.
    ''' </summary>
    Private iNumberWide As Integer
    ''' <summary>
    ''' Degrees, converted to radians in the helpers; each unit's angle is this value times its
    ''' distance from the centre position.
    ''' </summary>
    Private dAngleOfDeflection As Double
    ''' <summary>
    ''' After a width recalculation, the sum of the projections of units whose index is below
    ''' NumberWide / 2.
    ''' </summary>
    Private dProjection As Double
    Private dOverallOpeningWidth As Double
    Private dOverallOpeningHeight As Double
    Private dOverallFrameWidth As Double
    Private dOverallFrameHeight As Double
    ''' <summary>
    ''' The unit arrays each hold one slot per window, at that window's IndexOf position in the
    ''' source windowset.
    ''' </summary>
    Private dUnitOpeningWidth As Double()
    Private dUnitOpeningHeight As Double()
    Private dUnitFrameWidth As Double()
    Private dUnitFrameHeight As Double()

    ''' <summary>
    ''' Leaves the four unit arrays as Nothing; RecalculateProperties reads them, so they need
    ''' values before any other setter runs.
    ''' </summary>
    Public Sub New()
    End Sub

    'This constructor is designed to create a new instance of the BowCalculationProperties class that can be used to calculate Bow properties
    Public Sub New(ByVal SourceWindowset As AWindowset)
        MyClass.New()

        'Extract the "KeepGrow" property from the windowset's parent ADML
        Dim oOptions As New BowCalculationOptions
        If SourceWindowset.GrowSize Then
            oOptions.KeepGrowStatus = KeepGrowOptions.KeepFrameWide
        Else
            oOptions.KeepGrowStatus = KeepGrowOptions.KeepOpeningWide
        End If
        oCalculationOptions = oOptions

        'Load dimensions from the windowset
        iNumberWide = SourceWindowset.NumberWide
        dAngleOfDeflection = SourceWindowset.Dimensions.GetDimensionValue("Angle Of Deflection")
        dProjection = SourceWindowset.Dimensions.GetDimensionValue("Projection")
        dOverallFrameWidth = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
        dOverallFrameHeight = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
        dOverallOpeningWidth = SourceWindowset.Dimensions.GetDimensionValue("Overall Opening Width")
        dOverallOpeningHeight = SourceWindowset.Dimensions.GetDimensionValue("Overall Opening Height")

        ' Sized from the window count, not from NumberWide, so the two counts can differ.
        ReDim dUnitFrameWidth(SourceWindowset.Windows.Count - 1)
        ReDim dUnitFrameHeight(SourceWindowset.Windows.Count - 1)
        ReDim dUnitOpeningWidth(SourceWindowset.Windows.Count - 1)
        ReDim dUnitOpeningHeight(SourceWindowset.Windows.Count - 1)

        For Each oWindow As Window In SourceWindowset.Windows
            ' IndexOf puts each window's values at its position in the collection, the same
            ' position ApplyPropertiesToWindowset uses to write them back.
            dUnitFrameWidth(SourceWindowset.Windows.IndexOf(oWindow)) = oWindow.Dimensions.GetDimensionValue("Frame Width")
            dUnitFrameHeight(SourceWindowset.Windows.IndexOf(oWindow)) = oWindow.Dimensions.GetDimensionValue("Frame Height")
            dUnitOpeningWidth(SourceWindowset.Windows.IndexOf(oWindow)) = oWindow.Dimensions.GetDimensionValue("Opening Width")
            dUnitOpeningHeight(SourceWindowset.Windows.IndexOf(oWindow)) = oWindow.Dimensions.GetDimensionValue("Opening Height")
        Next
    End Sub

    ''' <summary>
    ''' Must be given a set with the same windows, in the same order, as the one this was built
    ''' from.
    ''' </summary>
    Public Sub ApplyPropertiesToWindowset(ByVal SourceWindowset As AWindowset)
        'Apply the new dimensions to the windowset
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Width", dOverallFrameWidth)
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Height", dOverallFrameHeight)
        SourceWindowset.Dimensions.SetDimensionValue("Overall Opening Width", dOverallOpeningWidth)
        SourceWindowset.Dimensions.SetDimensionValue("Overall Opening Height", dOverallOpeningHeight)
        SourceWindowset.Dimensions.SetDimensionValue("Angle Of Deflection", dAngleOfDeflection)
        SourceWindowset.Dimensions.SetDimensionValue("Projection", dProjection)
        For Each oWindow As Window In SourceWindowset.Windows
            oWindow.Dimensions.SetDimensionValue("Frame Width", dUnitFrameWidth(SourceWindowset.Windows.IndexOf(oWindow)))
            oWindow.Dimensions.SetDimensionValue("Frame Height", dUnitFrameHeight(SourceWindowset.Windows.IndexOf(oWindow)))
            oWindow.Dimensions.SetDimensionValue("Opening Width", dUnitOpeningWidth(SourceWindowset.Windows.IndexOf(oWindow)))
            oWindow.Dimensions.SetDimensionValue("Opening Height", dUnitOpeningHeight(SourceWindowset.Windows.IndexOf(oWindow)))
        Next
    End Sub

    ''' <summary>
    ''' The Select branch redistributes or recomputes per-unit values for the changed dimension,
    ''' then a shared tail sums frame widths, fills opening heights and logs. NumberOfWindowsWide,
    ''' Projection, UnitOpeningHeight and UnitFrameHeight have no branch and run only the tail.
    ''' </summary>
    Private Sub RecalculateProperties(ByVal ModifiedProperty As StandardBowProperties)
        'Calculate all other values
        Select Case ModifiedProperty
            Case StandardBowProperties.OverallOpeningWidth
                'set unit OWs to equal values
                For i As Integer = 0 To UBound(dUnitOpeningWidth)
                    ' Even split: 1800 over 3 wide gives 600 per unit. The division is on Double,
                    ' so a zero count yields infinity rather than an exception.
                    dUnitOpeningWidth(i) = dOverallOpeningWidth / NumberWide
                Next
                ' The recursive call derives frame widths and projection from the new openings;
                ' the tail then runs in both the inner and outer call, so one change writes two
                ' log entries.
                RecalculateProperties(StandardBowProperties.UnitOpeningWidth)

            ' A new angle keeps the current overall frame width and spreads it evenly before
            ' openings and projection are recomputed from it.
            Case StandardBowProperties.AngleOfDeflection, StandardBowProperties.OverallFrameWidth
                'Determine frame width
                For i As Integer = 0 To UBound(dUnitFrameWidth)
                    dUnitFrameWidth(i) = dOverallFrameWidth / NumberWide
                Next

                'Determine Projection, OW
                RecalculateProperties(StandardBowProperties.UnitFrameWidth)
                ' Rebuilt as the sum of the unit openings the recursive call just derived.
                dOverallOpeningWidth = 0
                For Each dUnitOpeningValue As Double In dUnitOpeningWidth
                    dOverallOpeningWidth += dUnitOpeningValue
                Next

            Case StandardBowProperties.UnitOpeningWidth
                dProjection = 0
                ' Positions are 1-based against a centre of NumberWide / 2 + 0.5: for 3 wide the
                ' centre is 2, so i=0 is left, i=1 is centre with zero projection and i=2 is
                ' right; for 4 wide the centre is 2.5 and no unit is centre.
                For i As Integer = 0 To iNumberWide - 1
                    Dim iUnitProjection As Double = 0

                    ' The angle passed on is the deflection times the unit's distance from the
                    ' centre position after GeneralMath rounding in the direction named for that
                    ' side.
                    If i + 1 < ((NumberWide / 2) + 0.5) Then
                        'Unit is to the Left of Center
                        iUnitProjection = GetProjectionFromOpeningWidth(dAngleOfDeflection * Abs(GeneralMath.Round((NumberWide / 2) + 0.5, 1, GeneralMath.RoundDirection.RoundRight) - (i + 1)), dUnitOpeningWidth(i))
                    ElseIf i + 1 > ((NumberWide / 2) + 0.5) Then
                        'Unit is to the Right of center
                        iUnitProjection = GetProjectionFromOpeningWidth(dAngleOfDeflection * Abs(GeneralMath.Round((NumberWide / 2) + 0.5, 1, GeneralMath.RoundDirection.RoundLeft) - (i + 1)), dUnitOpeningWidth(i))
                    ElseIf i + 1 = ((NumberWide / 2) + 0.5) Then
                        'Unit is center
                        iUnitProjection = 0
                    End If
                    ' The unit frame width comes from SolvePythagorian given the unit opening
                    ' width and this projection.
                    dUnitFrameWidth(i) = MathHelpers.SolvePythagorian(dUnitOpeningWidth(i), iUnitProjection, Double.Epsilon)
                    ' Only the left half is summed: for 4 wide indices 0 and 1, for 3 wide index 0
                    ' plus the centre index 1, whose projection is zero.
                    If i < NumberWide / 2 Then
                        dProjection += iUnitProjection
                    End If
                Next

            Case StandardBowProperties.UnitFrameWidth
                dProjection = 0
                For i As Integer = 0 To iNumberWide - 1
                    Dim iUnitProjection As Double = 0

                    ' Same position rules as the opening-width branch, but the projection comes
                    ' from the sine helper applied to the frame width.
                    If i + 1 < ((NumberWide / 2) + 0.5) Then
                        'Unit is to the Left of Center
                        iUnitProjection = GetProjectionFromFrameWidth(dAngleOfDeflection * Abs(GeneralMath.Round((NumberWide / 2) + 0.5, 1, GeneralMath.RoundDirection.RoundRight) - (i + 1)), dUnitFrameWidth(i))
                    ElseIf i + 1 > ((NumberWide / 2) + 0.5) Then
                        'Unit is to the Right of center
                        iUnitProjection = GetProjectionFromFrameWidth(dAngleOfDeflection * Abs(GeneralMath.Round((NumberWide / 2) + 0.5, 1, GeneralMath.RoundDirection.RoundLeft) - (i + 1)), dUnitFrameWidth(i))
                    ElseIf i + 1 = ((NumberWide / 2) + 0.5) Then
                        'Unit is center
                        iUnitProjection = 0
                    End If
                    ' The opening width is taken from SolvePythagorian using this projection and
                    ' the unit frame width.
                    dUnitOpeningWidth(i) = MathHelpers.SolvePythagorian(Double.Epsilon, iUnitProjection, dUnitFrameWidth(i))
                    ' This bound matches the opening width case. For 5 wide it sums indices
                    ' 0 to 2.
                    If i < NumberWide / 2 Then
                        dProjection += iUnitProjection
                    End If
                Next

            Case StandardBowProperties.OverallOpeningHeight
                For i As Integer = 0 To UBound(dUnitOpeningHeight)
                    ' Every unit gets the full overall height; heights are shared across units,
                    ' not divided.
                    dUnitOpeningHeight(i) = dOverallOpeningHeight
                Next

            Case StandardBowProperties.OverallFrameHeight
                For i As Integer = 0 To UBound(dUnitFrameHeight)
                    dUnitFrameHeight(i) = dOverallFrameHeight
                Next
        End Select

        ' Runs for every change, so the stored overall frame width always ends as the sum of the
        ' unit frame widths.
        dOverallFrameWidth = 0
        For Each dUnitFrameValue As Double In dUnitFrameWidth
            dOverallFrameWidth += dUnitFrameValue
        Next

        'Set unit opening heights to unit frame heights, unless opening heights were given
        If ModifiedProperty <> StandardBowProperties.UnitOpeningHeight AndAlso ModifiedProperty <> StandardBowProperties.OverallOpeningHeight Then
            For i As Integer = 0 To UBound(dUnitOpeningHeight)
                dUnitOpeningHeight(i) = dUnitFrameHeight(i)
            Next
        End If
        ' Read from the first unit only, so the arrays need at least one element. The overall
        ' frame height is never derived here, so setting UnitFrameHeight leaves it unchanged.
        dOverallOpeningHeight = dUnitOpeningHeight(0)


        ' The report is built from this instance after every call, nested recursive calls
        ' included.
        StatusLogging.WriteSimpleLogMessage("Bow Properties Updated.  Updated by """ & ModifiedProperty.ToString & """", _
                              SharedLibrary.StatusReportingHelpers.GenerateDetailedBowPropertiesReport(Me))
    End Sub

    ''' <summary>
    ''' Parameters and result are Single, so Double dimensions lose precision passing through.
    ''' Tangent of the angle times opening width: 1000 at 30 degrees gives about 577.
    ''' </summary>
    Private Function GetProjectionFromOpeningWidth(ByVal AngleOfDeflection As Single, ByVal OpeningWidth As Single) As Single
        Return Tan(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * OpeningWidth
    End Function
    ''' <summary>
    ''' Sine of the angle times frame width: 1000 at 30 degrees gives 500.
    ''' </summary>
    Private Function GetProjectionFromFrameWidth(ByVal AngleOfDeflection As Single, ByVal FrameWidth As Single) As Single
        Return Sin(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * FrameWidth
    End Function
    Private Function GetOpeningWidthFromProjection(ByVal AngleOfDeflection As Single, ByVal Projection As Single) As Single
        Return Tan(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * Projection
    End Function
    ''' <summary>
    ''' Cosine of the angle times frame width: 1000 at 60 degrees gives 500.
    ''' </summary>
    Private Function GetOpeningWidthFromFrameWidth(ByVal AngleOfDeflection As Single, ByVal FrameWidth As Single) As Single
        Return Cos(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * FrameWidth
    End Function
    Private Function GetFrameWidthFromOpeningWidth(ByVal AngleOfDeflection As Single, ByVal OpeningWidth As Single) As Single
        Return Tan(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * OpeningWidth
    End Function
    Private Function GetFrameWidthFromProjection(ByVal AngleOfDeflection As Single, ByVal Projection As Single) As Single
        Return Sin(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * Projection
    End Function

    ''' <summary>
    ''' Set from GrowSize by the windowset constructor: True gives KeepFrameWide, otherwise
    ''' KeepOpeningWide.
    ''' </summary>
    Property CalculationOptions() As BowCalculationOptions
        Get
            Return oCalculationOptions
        End Get
        Set(ByVal Value As BowCalculationOptions)
            oCalculationOptions = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this runs only the shared tail, so the unit arrays keep their length and values.
    ''' </summary>
    Property NumberWide() As Integer
        Get
            Return iNumberWide
        End Get
        Set(ByVal Value As Integer)
            iNumberWide = Value
            RecalculateProperties(StandardBowProperties.NumberOfWindowsWide)
        End Set
    End Property
    Property AngleOfDeflection() As Double
        Get
            Return dAngleOfDeflection
        End Get
        Set(ByVal Value As Double)
            dAngleOfDeflection = Value
            RecalculateProperties(StandardBowProperties.AngleOfDeflection)
        End Set
    End Property
    ''' <summary>
    ''' No branch handles Projection, so the value is stored but no widths are derived from it, and
    ''' a later width recalculation overwrites it.
    ''' </summary>
    Property Projection() As Double
        Get
            Return dProjection
        End Get
        Set(ByVal Value As Double)
            dProjection = Value
            RecalculateProperties(StandardBowProperties.Projection)
        End Set
    End Property
    Property OverallOpeningWidth() As Double
        Get
            Return dOverallOpeningWidth
        End Get
        Set(ByVal Value As Double)
            dOverallOpeningWidth = Value
            RecalculateProperties(StandardBowProperties.OverallOpeningWidth)
        End Set
    End Property
    Property OverallOpeningHeight() As Double
        Get
            Return dOverallOpeningHeight
        End Get
        Set(ByVal Value As Double)
            dOverallOpeningHeight = Value
            RecalculateProperties(StandardBowProperties.OverallOpeningHeight)
        End Set
    End Property
    Property OverallFrameWidth() As Double
        Get
            Return dOverallFrameWidth
        End Get
        Set(ByVal Value As Double)
            dOverallFrameWidth = Value
            RecalculateProperties(StandardBowProperties.OverallFrameWidth)
        End Set
    End Property
    Property OverallFrameHeight() As Double
        Get
            Return dOverallFrameHeight
        End Get
        Set(ByVal Value As Double)
            dOverallFrameHeight = Value
            RecalculateProperties(StandardBowProperties.OverallFrameHeight)
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the internal array itself, so changing its elements skips recalculation;
    ''' the setter keeps the caller's array rather than copying it.
    ''' </summary>
    Property UnitOpeningWidth() As Double()
        Get
            Return dUnitOpeningWidth
        End Get
        Set(ByVal Value As Double())
            dUnitOpeningWidth = Value
            RecalculateProperties(StandardBowProperties.UnitOpeningWidth)
        End Set
    End Property
    ''' <summary>
    ''' Heights set here are kept, because the tail skips copying frame heights over them, and the
    ''' first one becomes the overall opening height.
    ''' </summary>
    Property UnitOpeningHeight() As Double()
        Get
            Return dUnitOpeningHeight
        End Get
        Set(ByVal Value As Double())
            dUnitOpeningHeight = Value
            RecalculateProperties(StandardBowProperties.UnitOpeningHeight)
        End Set
    End Property
    Property UnitFrameWidth() As Double()
        Get
            Return dUnitFrameWidth
        End Get
        Set(ByVal Value As Double())
            dUnitFrameWidth = Value
            RecalculateProperties(StandardBowProperties.UnitFrameWidth)
        End Set
    End Property
    ''' <summary>
    ''' Only the tail runs, which copies these frame heights into the unit opening heights.
    ''' </summary>
    Property UnitFrameHeight() As Double()
        Get
            Return dUnitFrameHeight
        End Get
        Set(ByVal Value As Double())
            dUnitFrameHeight = Value
            RecalculateProperties(StandardBowProperties.UnitFrameHeight)
        End Set
    End Property
End Class
