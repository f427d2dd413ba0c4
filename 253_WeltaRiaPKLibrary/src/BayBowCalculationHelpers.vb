' Holds editable dimension sets for bay and bow window assemblies: it loads them from a windowset,
' recomputes the dependent dimensions whenever one changes, and writes them back. Each calculation
' class is built from a WeltaRia.AWindowset, copying overall dimensions from the windowset and
' per-unit dimensions from its windows straight into fields, with no recalculation. After that,
' each property setter stores its value and calls the private RecalculateProperties with the
' matching enum member, which derives the other fields by trigonometry and logs a report.
' ApplyPropertiesToWindowset then writes the fields back as Single values. The two offset classes
' start at zero and, given a windowset with a library object, hand themselves to a library
' routine.
Imports ZALDETIA.CommonLibrary

''' <summary>
''' Class to handle calculating the various dimensions a bay window product.
''' </summary>
''' <remarks></remarks>
Public Class BayCalculationProperties
#Region "Private Variables"
    ''' <summary>
    ''' Keep/grow choice read by RecalculateProperties in the flanker and center frame width cases.
    ''' It stays Nothing after the parameterless constructor, so CalculationOptions must be set
    ''' before those cases run, or reading KeepGrowStatus throws.
    ''' </summary>
    Dim oCalculationOptions As BayCalculationOptions
    ''' <summary>
    ''' Total units across the bay; CenterUnitCount treats two of them as flankers.
    ''' </summary>
    Dim iNumberWide As Integer
    ''' <summary>
    ''' Angle in degrees; the helper functions convert it to radians before taking sine, cosine or
    ''' tangent.
    ''' </summary>
    Dim dAngleOfDeflection As Double
    ''' <summary>
    ''' Depth of the bay, rederived from the flanker frame width and the angle in every width case.
    ''' </summary>
    Dim dProjection As Double
    Dim dOverallOpeningWidth As Double
    Dim dOverallOpeningHeight As Double
    Dim dOverallFrameWidth As Double
    Dim dOverallFrameHeight As Double
    ''' <summary>
    ''' Left and right flankers share one set of values, so ApplyPropertiesToWindowset writes both
    ''' sides the same.
    ''' </summary>
    Dim dFlankerUnitsOpeningWidth As Double
    Dim dFlankerUnitsOpeningHeight As Double
    Dim dFlankerUnitsFrameWidth As Double
    Dim dFlankerUnitsFrameHeight As Double
    ''' <summary>
    ''' One shared set of values for every non-flanker window, so all center units get the same
    ''' size.
    ''' </summary>
    Dim dCenterUnitsOpeningWidth As Double
    Dim dCenterUnitsOpeningHeight As Double
    Dim dCenterUnitsFrameWidth As Double
    Dim dCenterUnitsFrameHeight As Double
    ''' <summary>
    ''' Fraction of the overall opening width given to one flanker when OverallOpeningWidth is set;
    ''' 0.25 of 120 gives 30.
    ''' </summary>
    Dim dFlankerOpeningProportion As Double = 0.25
    ''' <summary>
    ''' Fraction of the overall frame width given to one flanker when the angle or overall frame
    ''' width is set; with 0.25 and 100, each flanker gets 25 and the two centers of a four-wide bay
    ''' share the remaining 50.
    ''' </summary>
    Dim dFlankerFrameProportion As Double = 0.25
#End Region
#Region "Initialization/ Exchange Functions"
    ''' <summary>
    ''' Empty New used for Serialization
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' New used to initialize this object with values from a Windowset
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal SourceWindowset As WeltaRia.AWindowset)
        ' Fields below are assigned directly rather than through the properties, so loading
        ' triggers no recalculation or logging.
        Me.New()

        'get the grow style options from the windowset itself
        Dim CalcOptions As New BayCalculationOptions
        ' GrowSize true means later flanker or center width changes recompute the overall widths;
        ' false keeps the overall frame width and redistributes it between the unit groups.
        If SourceWindowset.GrowSize Then
            CalcOptions.KeepGrowStatus = KeepGrowOptions.GrowSize
        Else
            CalcOptions.KeepGrowStatus = KeepGrowOptions.KeepSize
        End If
        Me.oCalculationOptions = CalcOptions

        'carry through the number of units
        Me.iNumberWide = SourceWindowset.NumberWide

        'carry through all the dimensions from the windowset level
        Me.dAngleOfDeflection = SourceWindowset.Dimensions.GetDimensionValue("Angle Of Deflection")
        Me.dProjection = SourceWindowset.Dimensions.GetDimensionValue("Projection")
        Me.dOverallFrameWidth = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
        Me.dOverallFrameHeight = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")

        'get some of the bay specific dims from the various windows
        Dim wdwINdex As Window
        ' Each window overwrites the shared fields for its group, so when the two flankers, or
        ' several center units, differ, the last one in the collection wins.
        For Each wdwINdex In SourceWindowset.Windows
            Select Case wdwINdex.WindowLocation
                ' Any location other than the two flanker locations counts as a center unit.
                Case StandardWindowLocations.LeftFlankerUnit, StandardWindowLocations.RightFlankerUnit
                    Me.dFlankerUnitsFrameWidth = wdwINdex.Dimensions.GetDimensionValue("Frame Width")
                    Me.dFlankerUnitsFrameHeight = wdwINdex.Dimensions.GetDimensionValue("Frame Height")
                    Me.dFlankerUnitsOpeningWidth = wdwINdex.Dimensions.GetDimensionValue("Opening Width")
                    Me.dFlankerUnitsOpeningHeight = wdwINdex.Dimensions.GetDimensionValue("Opening Height")
                Case Else
                    Me.dCenterUnitsFrameWidth = wdwINdex.Dimensions.GetDimensionValue("Frame Width")
                    Me.dCenterUnitsFrameHeight = wdwINdex.Dimensions.GetDimensionValue("Frame Height")
                    Me.dCenterUnitsOpeningWidth = wdwINdex.Dimensions.GetDimensionValue("Opening Width")
                    Me.dCenterUnitsOpeningHeight = wdwINdex.Dimensions.GetDimensionValue("Opening Height")
            End Select
        Next

        'now get the last of the values that need to be initialized
        Me.dOverallOpeningWidth = SourceWindowset.Dimensions.GetDimensionValue("Overall Opening Width")
        Me.dOverallOpeningHeight = SourceWindowset.Dimensions.GetDimensionValue("Overall Opening Height")
    End Sub
#End Region
#Region "Verify and Apply Functions"
    ''' <summary>
    ''' Applies the various values to the target windowset
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <remarks></remarks>
    Public Sub ApplyPropertiesToWindowset(ByVal SourceWindowset As WeltaRia.AWindowset)
        ' Values are narrowed to Single on the way out, so precision beyond Single is lost on a
        ' round trip.
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Width", Convert.ToSingle(Me.dOverallFrameWidth))
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Height", Convert.ToSingle(Me.dOverallFrameHeight))
        SourceWindowset.Dimensions.SetDimensionValue("Angle Of Deflection", Convert.ToSingle(Me.dAngleOfDeflection))
        SourceWindowset.Dimensions.SetDimensionValue("Projection", Convert.ToSingle(Me.dProjection))
        SourceWindowset.Dimensions.SetDimensionValue("Overall Opening Width", Convert.ToSingle(Me.dOverallOpeningWidth))
        SourceWindowset.Dimensions.SetDimensionValue("Overall Opening Height", Convert.ToSingle(Me.dOverallOpeningHeight))

        'also the windows
        Dim wdwINdex As WeltaRia.Window
        ' Window frame heights are not written here, so a changed unit frame height reaches the
        ' windows only through their opening heights, which RecalculateProperties copies from the
        ' frame heights.
        For Each wdwINdex In SourceWindowset.Windows
            Select Case wdwINdex.WindowLocation
                Case StandardWindowLocations.LeftFlankerUnit, StandardWindowLocations.RightFlankerUnit
                    'we handle the flanker windows
                    wdwINdex.Dimensions.SetDimensionValue("Frame Width", Convert.ToSingle(Me.dFlankerUnitsFrameWidth))
                    wdwINdex.Dimensions.SetDimensionValue("Opening Width", Convert.ToSingle(Me.dFlankerUnitsOpeningWidth))
                    wdwINdex.Dimensions.SetDimensionValue("Opening Height", Convert.ToSingle(Me.dFlankerUnitsOpeningHeight))
                Case Else
                    'and if we have something other than the flanker window, we handle the center windows
                    wdwINdex.Dimensions.SetDimensionValue("Frame Width", Convert.ToSingle(Me.dCenterUnitsFrameWidth))
                    wdwINdex.Dimensions.SetDimensionValue("Opening Width", Convert.ToSingle(Me.dCenterUnitsOpeningWidth))
                    wdwINdex.Dimensions.SetDimensionValue("Opening Height", Convert.ToSingle(Me.dCenterUnitsOpeningHeight))
            End Select
        Next
    End Sub
#End Region
#Region "Calculation Functions"
    ''' <summary>
    ''' Updates the entire set of class variables to reflect the new modified property
    ''' </summary>
    ''' <param name="ModifiedProperty"></param>
    ''' <remarks></remarks>
    Private Sub RecalculateProperties(ByVal ModifiedProperty As StandardBayProperties)
        'the following section will simply write "measurements" and simply update the existing
        'class variables to reflect those values.
        Select Case ModifiedProperty
            ' The flanker share is assigned through the FlankerUnitsOpeningWidth property, whose
            ' setter calls this method again. No Case here names that member, so the nested pass
            ' only reruns the height copy and the log. Center widths and frame widths are left as
            ' they were.
            Case StandardBayProperties.OverallOpeningWidth
                'the user changed the overall opening width, update the flanker opening width
                Me.FlankerUnitsOpeningWidth = Me.dOverallOpeningWidth * Me.dFlankerOpeningProportion
            ' Rebuilds all widths from the frame proportion. Trace with overall 100, proportion
            ' 0.25, 30 degrees and NumberWide 4: flanker frame 25, projection sin 30° × 25 = 12.5,
            ' center frame (100 − 50) / 2 = 25, center opening 25, and overall opening = 2 ×
            ' flanker opening + 50. The overall frame width itself is kept.
            Case StandardBayProperties.AngleOfDeflection, StandardBayProperties.OverallFrameWidth
                'the user changed the overall frame width, update platform widths
                Me.dFlankerUnitsFrameWidth = Me.dOverallFrameWidth * Me.dFlankerFrameProportion
                ' The helper takes and returns Single, so the projection carries Single precision
                ' even though the field is Double.
                Me.dProjection = Me.GetProjectionFromFrameWidth(Convert.ToSingle(Me.AngleOfDeflection), Convert.ToSingle(Me.dFlankerUnitsFrameWidth))
                Me.dFlankerUnitsOpeningWidth = SharedLibrary.MathHelpers.SolvePythagorian(Double.Epsilon, Me.dProjection, Me.dFlankerUnitsFrameWidth)
                ' CenterUnitCount is NumberWide − 2. At NumberWide 2 this divides a Double by
                ' zero, which gives infinity or NaN rather than an exception.
                Me.dCenterUnitsFrameWidth = (Me.dOverallFrameWidth - (Me.dFlankerUnitsFrameWidth * 2)) / Me.CenterUnitCount
                ' Center units get no angle applied, so opening width equals frame width.
                Me.dCenterUnitsOpeningWidth = Me.dCenterUnitsFrameWidth
                Me.dOverallOpeningWidth = (Me.dFlankerUnitsOpeningWidth * 2) + (Me.dCenterUnitsOpeningWidth * Me.CenterUnitCount)
            ' Flanker opening width is the cosine of the angle times the frame width (25 at 30°
            ' gives about 21.65), and projection is the sine (12.5).
            Case StandardBayProperties.FlankerUnitsFrameWidth
                'the user changed the frame width of the flanker unit on which we base all the
                'the rest of our calculations
                Me.dFlankerUnitsOpeningWidth = Me.GetOpeningWidthFromFrameWidth(Convert.ToSingle(Me.dAngleOfDeflection), Convert.ToSingle(Me.dFlankerUnitsFrameWidth))
                Me.dProjection = Me.GetProjectionFromFrameWidth(Convert.ToSingle(Me.AngleOfDeflection), Convert.ToSingle(Me.dFlankerUnitsFrameWidth))
                ' KeepSize holds the overall frame width and gives the remainder to the centers,
                ' without recomputing the overall opening width. GrowSize holds the centers and
                ' lets both overall widths change.
                Select Case Me.oCalculationOptions.KeepGrowStatus
                    Case KeepGrowOptions.KeepSize
                        Me.dCenterUnitsFrameWidth = (Me.dOverallFrameWidth - (Me.dFlankerUnitsFrameWidth * 2)) / Me.CenterUnitCount
                        Me.dCenterUnitsOpeningWidth = Me.dCenterUnitsFrameWidth
                    ' Example: flankers of 30 and two centers of 25 give an overall frame of 60 +
                    ' 50 = 110.
                    Case KeepGrowOptions.GrowSize
                        'just take the existing width, so that the overall width changes
                        Me.dOverallFrameWidth = (Me.dFlankerUnitsFrameWidth * 2) + (Me.dCenterUnitsFrameWidth * Me.CenterUnitCount)
                        Me.dOverallOpeningWidth = (Me.dFlankerUnitsOpeningWidth * 2) + (Me.dCenterUnitsOpeningWidth * Me.CenterUnitCount)
                End Select
            ' Mirrors the flanker case with the roles swapped. The projection is recomputed after
            ' either branch, so it follows whatever flanker width the branch leaves.
            Case StandardBayProperties.CenterUnitFrameWidth
                Me.dCenterUnitsOpeningWidth = Me.dCenterUnitsFrameWidth
                Select Case Me.oCalculationOptions.KeepGrowStatus
                    Case KeepGrowOptions.KeepSize
                        ' KeepSize splits what the centers leave of the overall frame between the
                        ' two flankers: overall 100 with two centers of 30 gives flankers of 20
                        ' each.
                        Me.dFlankerUnitsFrameWidth = (Me.dOverallFrameWidth - (Me.dCenterUnitsFrameWidth * Me.CenterUnitCount)) / 2
                        Me.dFlankerUnitsOpeningWidth = Me.GetOpeningWidthFromFrameWidth(Convert.ToSingle(Me.dAngleOfDeflection), Convert.ToSingle(Me.dFlankerUnitsFrameWidth))
                    Case KeepGrowOptions.GrowSize
                        'just take the existing width, so that the overall width changes
                        Me.dOverallFrameWidth = (Me.dFlankerUnitsFrameWidth * 2) + (Me.dCenterUnitsFrameWidth * Me.CenterUnitCount)
                        Me.dOverallOpeningWidth = (Me.dFlankerUnitsOpeningWidth * 2) + (Me.dCenterUnitsOpeningWidth * Me.CenterUnitCount)
                End Select
                'update the projection based on the flankers
                Me.dProjection = Me.GetProjectionFromFrameWidth(Convert.ToSingle(Me.AngleOfDeflection), Convert.ToSingle(Me.dFlankerUnitsFrameWidth))
        End Select

        'regardless of situation update the following numbers
        Me.dFlankerUnitsOpeningHeight = Me.dFlankerUnitsFrameHeight
        ' Opening heights always follow frame heights here, so a value set through an opening
        ' height property is replaced by the matching frame height before the method returns.
        ' Cases with no branch above, such as NumberWide, Projection or the heights, reach only
        ' this step and the log.
        Me.dCenterUnitsOpeningHeight = Me.dCenterUnitsFrameHeight
        ' The log runs on every pass, nested ones included, so a single property set can log more
        ' than once.
        Me.dOverallOpeningHeight = Me.dOverallFrameHeight

        'log the updated values
        StatusLogging.WriteSimpleLogMessage("Bay Properties Updated. Updated by """ & ModifiedProperty.ToString & """", _
            SharedLibrary.StatusReportingHelpers.GenerateDetailedBayPropertiesReport(Me))
    End Sub
#Region "Other Funtions"
    ''' <summary>
    ''' Tangent of the angle times the opening width: at 45° an opening of 20 gives 20.
    ''' </summary>
    Private Function GetProjectionFromOpeningWidth(ByVal AngleOfDeflection As Single, ByVal OpeningWidth As Single) As Single
        Return Math.Tan(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * OpeningWidth
    End Function
    ''' <summary>
    ''' Sine of the angle times the frame width: 30° and 25 give 12.5.
    ''' </summary>
    Private Function GetProjectionFromFrameWidth(ByVal AngleOfDeflection As Single, ByVal FrameWidth As Single) As Single
        Return Math.Sin(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * FrameWidth
    End Function
    ''' <summary>
    ''' Same tangent product, with the projection as the multiplier.
    ''' </summary>
    Private Function GetOpeningWidthFromProjection(ByVal AngleOfDeflection As Single, ByVal Projection As Single) As Single
        Return Math.Tan(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * Projection
    End Function
    ''' <summary>
    ''' Cosine of the angle times the frame width: 60° and 25 give 12.5, and at 0° the opening
    ''' equals the frame.
    ''' </summary>
    Private Function GetOpeningWidthFromFrameWidth(ByVal AngleOfDeflection As Single, ByVal FrameWidth As Single) As Single
        Return Math.Cos(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * FrameWidth
    End Function
    Private Function GetFrameWidthFromOpeningWidth(ByVal AngleOfDeflection As Single, ByVal OpeningWidth As Single) As Single
        Return Math.Tan(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * OpeningWidth
    End Function
    Private Function GetFrameWidthFromProjection(ByVal AngleOfDeflection As Single, ByVal Projection As Single) As Single
        Return Math.Sin(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * Projection
    End Function

    ''' <summary>
    ''' Every unit that is not one of the two flankers: 3 for NumberWide 5. It is zero or negative
    ''' for NumberWide below 3.
    ''' </summary>
    ReadOnly Property CenterUnitCount() As Integer
        Get
            Return NumberWide - 2
        End Get
    End Property
#End Region
#End Region
#Region "Properties"
    Property CalculationOptions() As BayCalculationOptions
        Get
            Return Me.oCalculationOptions
        End Get
        Set(ByVal Value As BayCalculationOptions)
            Me.oCalculationOptions = Value
        End Set
    End Property

    ''' <summary>
    ''' RecalculateProperties has no Case for NumberWide, so unit widths are not redistributed for
    ''' the new count; only the height copy and the log run.
    ''' </summary>
    Property NumberWide() As Integer
        Get
            Return Me.iNumberWide
        End Get
        Set(ByVal Value As Integer)
            Me.iNumberWide = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.NumberWide)
        End Set
    End Property
    ''' <summary>
    ''' Any angle change recomputes every width from FlankerFrameProportion, discarding flanker and
    ''' center widths set earlier.
    ''' </summary>
    Property AngleOfDeflection() As Double
        Get
            Return Me.dAngleOfDeflection
        End Get
        Set(ByVal Value As Double)
            Me.dAngleOfDeflection = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.AngleOfDeflection)
        End Set
    End Property
    ''' <summary>
    ''' RecalculateProperties has no projection case, so the value is kept until a later width or
    ''' angle change recomputes it.
    ''' </summary>
    Property Projection() As Double
        Get
            Return Me.dProjection
        End Get
        Set(ByVal Value As Double)
            Me.dProjection = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.Projection)
        End Set
    End Property
    Property OverallOpeningWidth() As Double
        Get
            Return Me.dOverallOpeningWidth
        End Get
        Set(ByVal Value As Double)
            Me.dOverallOpeningWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.OverallOpeningWidth)
        End Set
    End Property
    Property OverallOpeningHeight() As Double
        Get
            Return Me.dOverallOpeningHeight
        End Get
        Set(ByVal Value As Double)
            Me.dOverallOpeningHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.OverallOpeningHeight)
        End Set
    End Property
    Property OverallFrameWidth() As Double
        Get
            Return Me.dOverallFrameWidth
        End Get
        Set(ByVal Value As Double)
            Me.dOverallFrameWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.OverallFrameWidth)
        End Set
    End Property
    Property OverallFrameHeight() As Double
        Get
            Return Me.dOverallFrameHeight
        End Get
        Set(ByVal Value As Double)
            Me.dOverallFrameHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.OverallFrameHeight)
        End Set
    End Property
    ''' <summary>
    ''' Setting the flanker opening width directly leaves the flanker frame width and the projection
    ''' unchanged.
    ''' </summary>
    Property FlankerUnitsOpeningWidth() As Double
        Get
            Return Me.dFlankerUnitsOpeningWidth
        End Get
        Set(ByVal Value As Double)
            Me.dFlankerUnitsOpeningWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.FlankerUnitsOpeningWidth)
        End Set
    End Property
    Property FlankerUnitsOpeningHeight() As Double
        Get
            Return Me.dFlankerUnitsOpeningHeight
        End Get
        Set(ByVal Value As Double)
            Me.dFlankerUnitsOpeningHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.CenterUnitOpeningHeight)
        End Set
    End Property
    Property FlankerUnitsFrameWidth() As Double
        Get
            Return Me.dFlankerUnitsFrameWidth
        End Get
        Set(ByVal Value As Double)
            Me.dFlankerUnitsFrameWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.FlankerUnitsFrameWidth)
        End Set
    End Property
    Property FlankerUnitsFrameHeight() As Double
        Get
            Return Me.dFlankerUnitsFrameHeight
        End Get
        Set(ByVal Value As Double)
            Me.dFlankerUnitsFrameHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.FlankerUnitsFrameHeight)
        End Set
    End Property
    Property CenterUnitOpeningWidth() As Double
        Get
            Return Me.dCenterUnitsOpeningWidth
        End Get
        Set(ByVal Value As Double)
            Me.dCenterUnitsOpeningWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.CenterUnitOpeningWidth)
        End Set
    End Property
    Property CenterUnitOpeningHeight() As Double
        Get
            Return Me.dCenterUnitsOpeningHeight
        End Get
        Set(ByVal Value As Double)
            Me.dCenterUnitsOpeningHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.CenterUnitOpeningHeight)
        End Set
    End Property
    Property CenterUnitFrameWidth() As Double
        Get
            Return Me.dCenterUnitsFrameWidth
        End Get
        Set(ByVal Value As Double)
            Me.dCenterUnitsFrameWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.CenterUnitFrameWidth)
        End Set
    End Property
    Property CenterUnitFrameHeight() As Double
        Get
            Return Me.dCenterUnitsFrameHeight
        End Get
        Set(ByVal Value As Double)
            Me.dCenterUnitsFrameHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBayProperties.CenterUnitFrameHeight)
        End Set
    End Property
    ''' <summary>
    ''' Plain setter with no recalculation; the new proportion takes effect at the next
    ''' OverallOpeningWidth set.
    ''' </summary>
    Property FlankerOpeningProportion() As Double
        Get
            Return Me.dFlankerOpeningProportion
        End Get
        Set(ByVal Value As Double)
            Me.dFlankerOpeningProportion = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain setter with no recalculation; the new proportion takes effect at the next angle or
    ''' overall frame width set.
    ''' </summary>
    Property FlankerFrameProportion() As Double
        Get
            Return Me.dFlankerFrameProportion
        End Get
        Set(ByVal Value As Double)
            Me.dFlankerFrameProportion = Value
        End Set
    End Property
#End Region
End Class
''' <summary>
''' Class to handle calculating the various dimensions a Bow window product.
''' </summary>
''' <remarks></remarks>
Public Class BowCalculationProperties
#Region "Private Variables"
    ''' <summary>
    ''' Loaded the same way as in the bay class; RecalculateProperties in this class does not
    ''' consult it.
    ''' </summary>
    Private oCalculationOptions As BowCalculationOptions
    Private iNumberWide As Integer
    Private dAngleOfDeflection As Double
    Private dProjection As Double
    Private dOverallOpeningWidth As Double
    Private dOverallOpeningHeight As Double
    Private dOverallFrameWidth As Double
    Private dOverallFrameHeight As Double
    ''' <summary>
    ''' Per-unit arrays indexed by each window's position in the windowset's Windows collection. The
    ''' height loops index one array by another's bounds, so all four must stay the same length.
    ''' </summary>
    Private dUnitOpeningWidth() As Double
    Private dUnitOpeningHeight() As Double
    Private dUnitFrameWidth() As Double
    Private dUnitFrameHeight() As Double

#End Region
#Region "Initialization/ Exchange Functions"
    ''' <summary>
    ''' Empty New used for Serialization
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' New used to initialize this object with values from a Windowset
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal SourceWindowset As WeltaRia.AWindowset)
        ' As in the bay class, fields are loaded directly, so no recalculation runs during
        ' construction.
        Me.New()

        'get the grow style options from the windowset itself
        Dim CalcOptions As New BowCalculationOptions
        If SourceWindowset.GrowSize Then
            CalcOptions.KeepGrowStatus = KeepGrowOptions.GrowSize
        Else
            CalcOptions.KeepGrowStatus = KeepGrowOptions.KeepSize
        End If
        Me.oCalculationOptions = CalcOptions

        'carry through the number of units
        Me.iNumberWide = SourceWindowset.NumberWide

        'carry through all the dimensions from the windowset level
        Me.dAngleOfDeflection = SourceWindowset.Dimensions.GetDimensionValue("Angle Of Deflection")
        Me.dProjection = SourceWindowset.Dimensions.GetDimensionValue("Projection")
        Me.dOverallFrameWidth = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Width")
        Me.dOverallFrameHeight = SourceWindowset.Dimensions.GetDimensionValue("Overall Frame Height")
        Me.dOverallOpeningWidth = SourceWindowset.Dimensions.GetDimensionValue("Overall Opening Width")
        Me.dOverallOpeningHeight = SourceWindowset.Dimensions.GetDimensionValue("Overall Opening Height")

        'resize the array variables based on the number of units in this windowset
        ReDim Me.dUnitFrameWidth(SourceWindowset.Windows.Count - 1)
        ' ReDim to Count − 1 gives one slot per window. With no windows the arrays are empty, and
        ' a later RecalculateProperties fails when it reads element 0.
        ReDim Me.dUnitFrameHeight(SourceWindowset.Windows.Count - 1)
        ReDim Me.dUnitOpeningWidth(SourceWindowset.Windows.Count - 1)
        ReDim Me.dUnitOpeningHeight(SourceWindowset.Windows.Count - 1)

        'get the left and right unit dims from the windows
        Dim wdwINdex As Window
        For Each wdwINdex In SourceWindowset.Windows
            ' IndexOf finds the window's slot; if the same window object appears twice, both
            ' passes write to the first matching slot.
            Me.dUnitFrameWidth(SourceWindowset.Windows.IndexOf(wdwINdex)) = wdwINdex.Dimensions.GetDimensionValue("Frame Width")
            Me.dUnitFrameHeight(SourceWindowset.Windows.IndexOf(wdwINdex)) = wdwINdex.Dimensions.GetDimensionValue("Frame Height")
            Me.dUnitOpeningWidth(SourceWindowset.Windows.IndexOf(wdwINdex)) = wdwINdex.Dimensions.GetDimensionValue("Opening Width")
            Me.dUnitOpeningHeight(SourceWindowset.Windows.IndexOf(wdwINdex)) = wdwINdex.Dimensions.GetDimensionValue("Opening Height")
        Next

    End Sub
#End Region
#Region "Verify and Apply Functions"
    ''' <summary>
    ''' Applies the various values to the target windowset
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <remarks></remarks>
    Public Sub ApplyPropertiesToWindowset(ByVal SourceWindowset As WeltaRia.AWindowset)

        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Width", Convert.ToSingle(Me.dOverallFrameWidth))
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Height", Convert.ToSingle(Me.dOverallFrameHeight))
        SourceWindowset.Dimensions.SetDimensionValue("Overall Opening Width", Convert.ToSingle(Me.dOverallOpeningWidth))
        SourceWindowset.Dimensions.SetDimensionValue("Overall Opening Height", Convert.ToSingle(Me.dOverallOpeningHeight))
        SourceWindowset.Dimensions.SetDimensionValue("Angle Of Deflection", Convert.ToSingle(Me.dAngleOfDeflection))
        SourceWindowset.Dimensions.SetDimensionValue("Projection", Convert.ToSingle(Me.dProjection))

        'apply the unit dims to the windows
        Dim wdwINdex As WeltaRia.Window
        For Each wdwINdex In SourceWindowset.Windows
            ' Uses the same IndexOf positions as loading, so an array replaced through a property
            ' with fewer elements than there are windows raises IndexOutOfRangeException here.
            wdwINdex.Dimensions.SetDimensionValue("Frame Width", Convert.ToSingle(Me.dUnitFrameWidth(SourceWindowset.Windows.IndexOf(wdwINdex))))
            wdwINdex.Dimensions.SetDimensionValue("Frame Height", Convert.ToSingle(Me.dUnitFrameHeight(SourceWindowset.Windows.IndexOf(wdwINdex))))
            wdwINdex.Dimensions.SetDimensionValue("Opening Width", Convert.ToSingle(Me.dUnitOpeningWidth(SourceWindowset.Windows.IndexOf(wdwINdex))))
            wdwINdex.Dimensions.SetDimensionValue("Opening Height", Convert.ToSingle(Me.dUnitOpeningHeight(SourceWindowset.Windows.IndexOf(wdwINdex))))
        Next

    End Sub
#End Region
#Region "Calculation Functions"
    ''' <summary>
    ''' Updates the entire set of class variables to reflect the new modified property
    ''' </summary>
    ''' <param name="ModifiedProperty"></param>
    ''' <remarks></remarks>
    Private Sub RecalculateProperties(ByVal ModifiedProperty As StandardBowProperties)
        Select Case ModifiedProperty

            ' Splits the overall opening evenly: 90 over NumberWide 3 gives 30 per unit. The loop
            ' covers the array length but divides by NumberWide, so the units add back to the
            ' overall only when the two agree. The nested pass then derives frame widths and
            ' projection from these openings.
            Case StandardBowProperties.OverallOpeningWidth
                'if there was a change in the overall opening width, we always recalulate based
                'the premis that we want to change the units, in a "keep size" fashion

                'update the width of each unit so that the overall width is maintained
                For i = 0 To UBound(Me.dUnitOpeningWidth)
                    Me.dUnitOpeningWidth(i) = Me.dOverallOpeningWidth / Me.NumberWide
                Next

                'signal to the system to update the projections, frame and projections
                Me.RecalculateProperties(StandardBowProperties.UnitOpeningWidth)

            ' Splits the overall frame width evenly, lets the UnitFrameWidth pass derive openings
            ' and projection, then sums the openings. The frame width is re-summed from the units
            ' at the end, so it equals the value set only when NumberWide matches the array
            ' length.
            Case StandardBowProperties.AngleOfDeflection, StandardBowProperties.OverallFrameWidth
                'if there was a change in the angle of deflection or the overall frame width
                'then we want to update the unit frame, opening and projection values based
                'on a constant proportional width to the overall frame

                For i = 0 To UBound(Me.dUnitFrameWidth)
                    Me.dUnitFrameWidth(i) = Me.dOverallFrameWidth / Me.NumberWide
                Next

                'Update the unit widths
                Me.RecalculateProperties(StandardBowProperties.UnitFrameWidth)

                'update the overall opening width
                Me.dOverallOpeningWidth = 0
                ' The overall opening width becomes the plain sum of the unit openings.
                For Each dblWidth As Double In Me.dUnitOpeningWidth
                    Me.dOverallOpeningWidth += dblWidth
                Next

            ' Each unit's angle is AngleOfDeflection times its distance from the middle position
            ' NumberWide / 2 + 0.5. For NumberWide 5 the middle is 3, so units 1 to 5 get 2θ, θ,
            ' 0, θ, 2θ, and the middle unit of an odd count has zero projection.
            Case StandardBowProperties.UnitOpeningWidth
                'we change the projection based on the unit opening widths
                Me.dProjection = 0
                ' Runs to iNumberWide − 1 while the arrays are sized from the window count, so
                ' NumberWide must not exceed the array length.
                For i = 0 To Me.iNumberWide - 1
                    Dim dblTotalProj As Double = 0
                    ' Units left of the middle round the midpoint up and units right of it round
                    ' it down; for an odd count the midpoint is already whole, so both give the
                    ' same value.
                    If (i + 1) < ((Me.NumberWide / 2) + 0.5) Then
                        dblTotalProj = Me.GetProjectionFromOpeningWidth(Me.dAngleOfDeflection * System.Math.Abs((GeneralMath.Round((Me.NumberWide / 2) + 0.5, 1, GeneralMath.RoundDirection.Up) - (i + 1))), Me.dUnitOpeningWidth(i))
                    ElseIf (i + 1) > ((Me.NumberWide / 2) + 0.5) Then
                        dblTotalProj = Me.GetProjectionFromOpeningWidth(Me.dAngleOfDeflection * System.Math.Abs((GeneralMath.Round((Me.NumberWide / 2) + 0.5, 1, GeneralMath.RoundDirection.Down) - (i + 1))), Me.dUnitOpeningWidth(i))
                    ElseIf (i + 1) = ((Me.NumberWide / 2) + 0.5) Then
                        dblTotalProj = 0
                    End If
                    'solve for the frame width
                    Me.dUnitFrameWidth(i) = SharedLibrary.MathHelpers.SolvePythagorian(Me.dUnitOpeningWidth(i), dblTotalProj, Double.Epsilon)

                    ' Only the left half adds to the total, plus the middle unit of an odd count,
                    ' whose share is 0. So for NumberWide 5 at θ = 10° with openings of 30, the
                    ' projection is tan 20° × 30 + tan 10° × 30 ≈ 10.92 + 5.29 = 16.21.
                    If i < (Me.NumberWide / 2) Then          'then add the total offset projection value to the rolling projection total
                        Me.dProjection += dblTotalProj
                    End If
                Next


            ' Same angle layout as the opening case but starting from frame widths with sine: at
            ' 10° a frame of 30 projects about 5.21. Each opening width is then solved from the
            ' frame width and that projection.
            Case StandardBowProperties.UnitFrameWidth
                'we change the projection based on the unit frame widths
                Me.dProjection = 0
                For i = 0 To Me.iNumberWide - 1
                    Dim dblTotalProj As Double = 0
                    If (i + 1) < ((Me.NumberWide / 2) + 0.5) Then
                        dblTotalProj = Me.GetProjectionFromFrameWidth(Me.dAngleOfDeflection * System.Math.Abs((GeneralMath.Round((Me.NumberWide / 2) + 0.5, 1, GeneralMath.RoundDirection.Up) - (i + 1))), Me.dUnitFrameWidth(i))
                    ElseIf (i + 1) > ((Me.NumberWide / 2) + 0.5) Then
                        dblTotalProj = Me.GetProjectionFromFrameWidth(Me.dAngleOfDeflection * System.Math.Abs((GeneralMath.Round((Me.NumberWide / 2) + 0.5, 1, GeneralMath.RoundDirection.Down) - (i + 1))), Me.dUnitFrameWidth(i))
                    ElseIf (i + 1) = ((Me.NumberWide / 2) + 0.5) Then
                        dblTotalProj = 0
                    End If

                    'solve for the unit opening width
                    Me.dUnitOpeningWidth(i) = SharedLibrary.MathHelpers.SolvePythagorian(Double.Epsilon, dblTotalProj, Me.dUnitFrameWidth(i))

                    If i < (Me.NumberWide / 2) Then          'then add the total offset projection value to the rolling projection total
                        Me.dProjection += dblTotalProj
                    End If
                Next

            Case StandardBowProperties.OverallOpeningHeight
                ' Every unit takes the overall opening height, and the copy from frame heights
                ' below is skipped for this case.
                For i = 0 To UBound(Me.dUnitOpeningHeight)
                    Me.dUnitOpeningHeight(i) = Me.dOverallOpeningHeight
                Next

            Case StandardBowProperties.OverallFrameHeight
                ' Every unit takes the overall frame height; opening heights then follow through
                ' the copy below.
                For i = 0 To UBound(Me.dUnitFrameHeight)
                    Me.dUnitFrameHeight(i) = Me.dOverallFrameHeight
                Next

        End Select

        'after all is said and done, add up all the new units into the OverallFrameWidth value
        Me.dOverallFrameWidth = 0
        ' Runs for every case, so on return the overall frame width is always the sum of the unit
        ' frame widths, and a value set through OverallFrameWidth is replaced by this sum.
        For Each dblWidth As Double In Me.dUnitFrameWidth
            Me.dOverallFrameWidth += dblWidth
        Next

        'update the height projection values, unless opening heights were given
        If ModifiedProperty <> StandardBowProperties.UnitOpeningHeight AndAlso ModifiedProperty <> StandardBowProperties.OverallOpeningHeight Then
            ' Unless unit or overall opening heights were the change, each unit's opening height
            ' is reset to its frame height.
            For i = 0 To UBound(Me.dUnitOpeningHeight)
                Me.dUnitOpeningHeight(i) = Me.dUnitFrameHeight(i)
            Next
        End If
        ' The overall opening height takes unit 0's value, so differing unit heights are not
        ' reflected. An empty array throws here, and the cases that recurse log twice.
        Me.dOverallOpeningHeight = Me.dUnitOpeningHeight(0)

        'log the updated values
        StatusLogging.WriteSimpleLogMessage("Bow Properties Updated. Updated by """ & ModifiedProperty.ToString & """", _
            SharedLibrary.StatusReportingHelpers.GenerateDetailedBowPropertiesReport(Me))
    End Sub
#Region "Other Funtions"
    ''' <summary>
    ''' Double versions of the bay helpers, so recalculation keeps full precision: tan 30° × 20 ≈
    ''' 11.55.
    ''' </summary>
    Private Function GetProjectionFromOpeningWidth(ByVal AngleOfDeflection As Double, ByVal OpeningWidth As Double) As Double
        Return Math.Tan(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * OpeningWidth
    End Function
    ''' <summary>
    ''' Sine of the angle times the frame width: 10° and 30 give about 5.21.
    ''' </summary>
    Private Function GetProjectionFromFrameWidth(ByVal AngleOfDeflection As Double, ByVal FrameWidth As Double) As Double
        Return Math.Sin(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * FrameWidth
    End Function
    Private Function GetOpeningWidthFromProjection(ByVal AngleOfDeflection As Double, ByVal Projection As Double) As Double
        Return Math.Tan(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * Projection
    End Function
    ''' <summary>
    ''' Cosine of the angle times the frame width: 60° and 30 give 15.
    ''' </summary>
    Private Function GetOpeningWidthFromFrameWidth(ByVal AngleOfDeflection As Double, ByVal FrameWidth As Double) As Double
        Return Math.Cos(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * FrameWidth
    End Function
    Private Function GetFrameWidthFromOpeningWidth(ByVal AngleOfDeflection As Double, ByVal OpeningWidth As Double) As Double
        Return Math.Tan(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * OpeningWidth
    End Function
    Private Function GetFrameWidthFromProjection(ByVal AngleOfDeflection As Double, ByVal Projection As Double) As Double
        Return Math.Sin(SharedLibrary.MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * Projection
    End Function
#End Region
#End Region
#Region "Properties"
    Property CalculationOptions() As BowCalculationOptions
        Get
            Return Me.oCalculationOptions
        End Get
        Set(ByVal Value As BowCalculationOptions)
            Me.oCalculationOptions = Value
        End Set
    End Property

    ''' <summary>
    ''' There is no NumberWide case and the arrays are not resized, so the arrays keep the
    ''' windowset's window count while the loops follow the new value.
    ''' </summary>
    Property NumberWide() As Integer
        Get
            Return Me.iNumberWide
        End Get
        Set(ByVal Value As Integer)
            Me.iNumberWide = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.NumberWide)
        End Set
    End Property
    Property AngleOfDeflection() As Double
        Get
            Return Me.dAngleOfDeflection
        End Get
        Set(ByVal Value As Double)
            Me.dAngleOfDeflection = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.AngleOfDeflection)
        End Set
    End Property
    ''' <summary>
    ''' Kept until a unit width change recomputes it; no case here derives widths from a projection.
    ''' </summary>
    Property Projection() As Double
        Get
            Return Me.dProjection
        End Get
        Set(ByVal Value As Double)
            Me.dProjection = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.Projection)
        End Set
    End Property
    Property OverallOpeningWidth() As Double
        Get
            Return Me.dOverallOpeningWidth
        End Get
        Set(ByVal Value As Double)
            Me.dOverallOpeningWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.OverallOpeningWidth)
        End Set
    End Property
    Property OverallOpeningHeight() As Double
        Get
            Return Me.dOverallOpeningHeight
        End Get
        Set(ByVal Value As Double)
            Me.dOverallOpeningHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.OverallOpeningHeight)
        End Set
    End Property
    Property OverallFrameWidth() As Double
        Get
            Return Me.dOverallFrameWidth
        End Get
        Set(ByVal Value As Double)
            Me.dOverallFrameWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.OverallFrameWidth)
        End Set
    End Property
    Property OverallFrameHeight() As Double
        Get
            Return Me.dOverallFrameHeight
        End Get
        Set(ByVal Value As Double)
            Me.dOverallFrameHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.OverallFrameHeight)
        End Set
    End Property
    ''' <summary>
    ''' The array is stored by reference, so later edits made through the caller's copy show up here
    ''' without any recalculation.
    ''' </summary>
    Property UnitOpeningWidth() As Double()
        Get
            Return Me.dUnitOpeningWidth
        End Get
        Set(ByVal Value As Double())
            Me.dUnitOpeningWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.UnitOpeningWidth)
        End Set
    End Property
    ''' <summary>
    ''' Opening heights set this way survive the height copy, and the overall opening height becomes
    ''' element 0.
    ''' </summary>
    Property UnitOpeningHeight() As Double()
        Get
            Return Me.dUnitOpeningHeight
        End Get
        Set(ByVal Value As Double())
            Me.dUnitOpeningHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.UnitOpeningHeight)
        End Set
    End Property
    Property UnitFrameWidth() As Double()
        Get
            Return Me.dUnitFrameWidth
        End Get
        Set(ByVal Value As Double())
            Me.dUnitFrameWidth = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.UnitFrameWidth)
        End Set
    End Property
    Property UnitFrameHeight() As Double()
        Get
            Return Me.dUnitFrameHeight
        End Get
        Set(ByVal Value As Double())
            Me.dUnitFrameHeight = Value
            'recalulate the properties
            Me.RecalculateProperties(StandardBowProperties.UnitFrameHeight)
        End Set
    End Property
#End Region
End Class
''' <summary>
''' Offsets used for bay and bow projection; every field starts at 0.
''' </summary>
Public Class BayBowProjectionOffsets
    Public FrameDepth As Single = 0
    Public BrickmouldDepth As Single = 0
    Public BrickmouldOffset As Single = 0
    Public BrickmouldOverhang As Single = 0
    Public JambDepth As Single = 0
    Public JambOffset As Single = 0
    Public CustomOffset As Single = 0
    ''' <summary>
    ''' Empty New used for Serialization
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Only when both the windowset and its LibraryObject are present are the windowset and this
    ''' instance passed to the named library routine; otherwise every field stays 0.
    ''' </summary>
    Public Sub New(ByVal windowset As AWindowset)
        If Not windowset Is Nothing Then
            If Not windowset.LibraryObject Is Nothing Then
                windowset.LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "BayBowProjectionOffsetInitialization", New Object() {windowset, Me})
            End If
        End If
    End Sub
End Class
''' <summary>
''' Offsets used for bay and bow width; the same fields as the projection offsets except JambDepth,
''' all starting at 0.
''' </summary>
Public Class BayBowWidthOffsets
    Public FrameDepth As Single = 0
    Public BrickmouldDepth As Single = 0
    Public BrickmouldOffset As Single = 0
    Public BrickmouldOverhang As Single = 0
    Public JambOffset As Single = 0
    Public CustomOffset As Single = 0
    ''' <summary>
    ''' Empty New used for Serialization
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Same guarded handoff as the projection offsets, to the width initialization routine; with
    ''' either object Nothing, every field stays 0.
    ''' </summary>
    Public Sub New(ByVal windowset As AWindowset)
        If Not windowset Is Nothing Then
            If Not windowset.LibraryObject Is Nothing Then
                windowset.LibraryObject.RunPKLibraryClassFunction(215, "WindowDimensionLogic", "BayBowWidthOffsetInitialization", New Object() {windowset, Me})
            End If
        End If
    End Sub
End Class
