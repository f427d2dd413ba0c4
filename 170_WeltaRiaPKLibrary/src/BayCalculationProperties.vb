' Holds the dimensions of a bay windowset in millimeters, with one shared set of values for both
' flanker units and one for all center units, and keeps them consistent when one value changes.
' The constructor copies values from an AWindowset, each property setter stores its value and
' calls RecalculateProperties to derive the dependent widths, projection and opening heights, and
' ApplyPropertiesToWindowset writes the results back by dimension name. The KeepGrowStatus taken
' from the windowset's GrowSize decides whether a changed unit width is absorbed by the other
' units or grows the overall width. Every recalculation is logged with a report of the whole
' object.
Imports WeltaRia
Imports System.Math
Imports ZALDETIA.CommonLibrary.ApplicationConstants
Imports ZALDETIA.ClassLibrary.StatusReportingHelpers
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.SharedLibrary
''' <summary>
''' Values stay consistent only when changed through the property setters; CalculationOptions must
''' be set before a flanker or center frame width is assigned, because those recalculation cases
''' read KeepGrowStatus from it.
''' </summary>
Public Class BayCalculationProperties

    'Dimensions which define the bay.
    'Calculations are in milimeters
    Private oCalculationOptions As BayCalculationOptions
    ''' <summary>
    ''' Total units across the bay; CenterUnitCount is this minus the two flankers.
    ''' </summary>
    Private iNumberWide As Integer
    Private dAngleOfDeflection As Double
    Private dProjection As Double
    Private dOverallOpeningWidth As Double
    Private dOverallOpeningHeight As Double
    Private dOverallFrameWidth As Double
    Private dOverallFrameHeight As Double
    Private dFlankerUnitsOpeningWidth As Double
    Private dFlankerUnitsOpeningHeight As Double
    Private dFlankerUnitsFrameWidth As Double
    Private dFlankerUnitsFrameHeight As Double
    Private dCenterUnitsOpeningWidth As Double
    Private dCenterUnitsOpeningHeight As Double
    Private dCenterUnitsFrameWidth As Double
    Private dCenterUnitsFrameHeight As Double
    ''' <summary>
    ''' Fractions used to size one flanker from an overall width, so the default 0.25 gives each
    ''' flanker a quarter and leaves half for the center units; changing these through their
    ''' properties triggers no recalculation.
    ''' </summary>
    Private dFlankerOpeningProportion As Double = 0.25
    Private dFlankerFrameProportion As Double = 0.25

    Public Sub New()
    End Sub

    'This constructor is designed to create a new instance of the BayCalculationProperties class that can be used to calculate bay properties
    Public Sub New(ByVal SourceWindowset As AWindowset)
        ' Runs the empty parameterless constructor first; all loading happens below.
        MyClass.New()

        'Extract the "KeepGrow" property from the windowset's parent ADML
        Dim oOptions As New BayCalculationOptions
        ' GrowSize True maps to KeepFrameWide and False to KeepOpeningWide; only the
        ' FlankerUnitsFrameWidth and CenterUnitFrameWidth cases of RecalculateProperties read this
        ' option.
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

        ' Any window whose location is not a left or right flanker is treated as a center unit,
        ' and when several windows fall in the same group the last one read supplies the stored
        ' values.
        For Each oWindow As Window In SourceWindowset.Windows
            Select Case oWindow.WindowLocation
                Case StandardWindowLocations.LeftFlanker, StandardWindowLocations.RightFlanker
                    'Flanker units
                    dFlankerUnitsFrameWidth = oWindow.Dimensions.GetDimensionValue("Frame Width")
                    dFlankerUnitsFrameHeight = oWindow.Dimensions.GetDimensionValue("Frame Height")
                    dFlankerUnitsOpeningWidth = oWindow.Dimensions.GetDimensionValue("Opening Width")
                    dFlankerUnitsOpeningHeight = oWindow.Dimensions.GetDimensionValue("Opening Height")
                Case Else
                    'Assume a center unit
                    dCenterUnitsFrameWidth = oWindow.Dimensions.GetDimensionValue("Frame Width")
                    dCenterUnitsFrameHeight = oWindow.Dimensions.GetDimensionValue("Frame Height")
                    dCenterUnitsOpeningWidth = oWindow.Dimensions.GetDimensionValue("Opening Width")
                    dCenterUnitsOpeningHeight = oWindow.Dimensions.GetDimensionValue("Opening Height")
            End Select
        Next

        dOverallOpeningWidth = SourceWindowset.Dimensions.GetDimensionValue("Overall Opening Width")
        dOverallOpeningHeight = SourceWindowset.Dimensions.GetDimensionValue("Overall Opening Height")
    End Sub

    ''' <summary>
    ''' Both flankers receive the same flanker values and every other window receives the center
    ''' values, mirroring how the constructor grouped them, and the dimension names match the ones
    ''' the constructor reads.
    ''' </summary>
    Public Sub ApplyPropertiesToWindowset(ByVal SourceWindowset As AWindowset)
        'Apply the new dimensions to the windowset
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Width", dOverallFrameWidth)
        SourceWindowset.Dimensions.SetDimensionValue("Overall Frame Height", dOverallFrameHeight)
        SourceWindowset.Dimensions.SetDimensionValue("Angle Of Deflection", dAngleOfDeflection)
        SourceWindowset.Dimensions.SetDimensionValue("Projection", dProjection)
        SourceWindowset.Dimensions.SetDimensionValue("Overall Opening Width", dOverallOpeningWidth)
        SourceWindowset.Dimensions.SetDimensionValue("Overall Opening Height", dOverallOpeningHeight)
        For Each oWindow As Window In SourceWindowset.Windows
            Select Case oWindow.WindowLocation
                Case StandardWindowLocations.LeftFlanker, StandardWindowLocations.RightFlanker
                    'Flanker units
                    oWindow.Dimensions.SetDimensionValue("Frame Width", dFlankerUnitsFrameWidth)
                    oWindow.Dimensions.SetDimensionValue("Opening Width", dFlankerUnitsOpeningWidth)
                    oWindow.Dimensions.SetDimensionValue("Opening Height", dFlankerUnitsOpeningHeight)
                Case Else
                    'Assume a center unit
                    oWindow.Dimensions.SetDimensionValue("Frame Width", dCenterUnitsFrameWidth)
                    oWindow.Dimensions.SetDimensionValue("Opening Width", dCenterUnitsOpeningWidth)
                    oWindow.Dimensions.SetDimensionValue("Opening Height", dCenterUnitsOpeningHeight)
            End Select
        Next
    End Sub


    ''' <summary>
    ''' Treats the property named by ModifiedProperty as fixed and derives the others from it;
    ''' values without a case here, such as NumberOfWindowsWide or Projection, go straight to the
    ''' opening-height step and the log message.
    ''' </summary>
    Private Sub RecalculateProperties(ByVal ModifiedProperty As StandardBayProperties)
        'Calculate all other values

        Select Case ModifiedProperty
            ' Assigning through the FlankerUnitsOpeningWidth property calls this method again with
            ' FlankerUnitsOpeningWidth, which has no case, so the inner call only resets heights
            ' and logs before this call does the same; for example 2400 × 0.25 gives 600.
            Case StandardBayProperties.OverallOpeningWidth
                'Calculation options:
                ' 1. Set flanker unit opening sizes to predefined FOW
                FlankerUnitsOpeningWidth = dOverallOpeningWidth * dFlankerOpeningProportion

            ' Worked example with overall frame width 3000, proportion 0.25, angle 30° and
            ' NumberWide 3: flanker frame 750, projection sin 30° × 750 = 375, center frame (3000
            ' − 1500) / 1 = 1500, center opening 1500, and overall opening is two flanker openings
            ' plus 1500.
            Case StandardBayProperties.AngleOfDeflection, StandardBayProperties.OverallFrameWidth
                'Calculation options:
                ' 1. Set flanker units to predefined FOW
                ' 2. Set center units to fill space
                dFlankerUnitsFrameWidth = dOverallFrameWidth * dFlankerFrameProportion
                ' The Double AngleOfDeflection property is narrowed to Single by the helper's
                ' parameter type.
                dProjection = GetProjectionFromFrameWidth(AngleOfDeflection, dFlankerUnitsFrameWidth)
                dFlankerUnitsOpeningWidth = MathHelpers.SolvePythagorian(Double.Epsilon, dProjection, dFlankerUnitsFrameWidth)
                ' With NumberWide 2 CenterUnitCount is 0, and Double division then yields Infinity
                ' or NaN rather than raising an exception.
                dCenterUnitsFrameWidth = (dOverallFrameWidth - (dFlankerUnitsFrameWidth * 2)) / CenterUnitCount
                dCenterUnitsOpeningWidth = dCenterUnitsFrameWidth
                dOverallOpeningWidth = (2 * dFlankerUnitsOpeningWidth) + (dCenterUnitsOpeningWidth * CenterUnitCount)

            Case StandardBayProperties.FlankerUnitsFrameWidth
                'Calculation options:
                ' 1/2. Same as OverallFrameWidth
                ' 3. Set flanker openings to values consistent with AOD
                dFlankerUnitsOpeningWidth = GetOpeningWidthFromFrameWidth(dAngleOfDeflection, dFlankerUnitsFrameWidth)
                dProjection = GetProjectionFromFrameWidth(AngleOfDeflection, dFlankerUnitsFrameWidth)

                ' KeepOpeningWide holds the overall frame width and lets the center units absorb
                ' the change; KeepFrameWide holds the center units and rebuilds the overall
                ' widths. With NumberWide 3, overall 3000, center 1500 and flanker set to 800, the
                ' first gives center 1400 and the second gives overall frame 3100.
                Select Case oCalculationOptions.KeepGrowStatus
                    Case KeepGrowOptions.KeepOpeningWide
                        'Set center units to fill space
                        dCenterUnitsFrameWidth = (dOverallFrameWidth - (dFlankerUnitsFrameWidth * 2)) / CenterUnitCount
                        dCenterUnitsOpeningWidth = dCenterUnitsFrameWidth
                    Case KeepGrowOptions.KeepFrameWide
                        'Set unit frame and opening to values consistent with AOD
                        dOverallFrameWidth = (dFlankerUnitsFrameWidth * 2) + (dCenterUnitsFrameWidth * CenterUnitCount)
                        dOverallOpeningWidth = (dFlankerUnitsOpeningWidth * 2) + (dCenterUnitsOpeningWidth * CenterUnitCount)
                End Select
            ' Center openings are set equal to center frames in every branch, since center units
            ' carry no deflection angle here.
            Case StandardBayProperties.CenterUnitFrameWidth
                'Calculation options:
                ' 0.4.1.X Center units are directly controllable by the user.
                dCenterUnitsOpeningWidth = dCenterUnitsFrameWidth

                '5. Same as OverallFrameWidth
                Select Case oCalculationOptions.KeepGrowStatus
                    Case KeepGrowOptions.KeepOpeningWide
                        'Set flanker units to geometrically permissible values (OW to match FW)
                        dFlankerUnitsFrameWidth = (dOverallFrameWidth - (dCenterUnitsFrameWidth * CenterUnitCount)) / 2
                        dFlankerUnitsOpeningWidth = GetOpeningWidthFromFrameWidth(dAngleOfDeflection, dFlankerUnitsFrameWidth)
                    Case KeepGrowOptions.KeepFrameWide
                        'Set unit frame and opening to values consistent with AOD
                        dOverallFrameWidth = (dFlankerUnitsFrameWidth * 2) + (dCenterUnitsFrameWidth * CenterUnitCount)
                        dOverallOpeningWidth = (dFlankerUnitsOpeningWidth * 2) + (dCenterUnitsOpeningWidth * CenterUnitCount)
                End Select
                ' 4B. Same as FlankerUnitsFrameWidth
                dProjection = GetProjectionFromFrameWidth(AngleOfDeflection, dFlankerUnitsFrameWidth)
        End Select

        'Opening height
        dFlankerUnitsOpeningHeight = dFlankerUnitsFrameHeight
        dCenterUnitsOpeningHeight = dCenterUnitsFrameHeight
        dOverallOpeningHeight = dOverallFrameHeight

        ' The report is generated from Me after all updates, so the log shows the final state of
        ' this recalculation.
        StatusLogging.WriteSimpleLogMessage("Bay Properties Updated.  Updated by """ & ModifiedProperty.ToString & """", _
                              SharedLibrary.StatusReportingHelpers.GenerateDetailedBayPropertiesReport(Me))
    End Sub

    ''' <summary>
    ''' All helpers take the angle in degrees and convert it to radians; parameters and result are
    ''' Single, so the Double fields passed in are narrowed. Here tan(angle) × opening width, e.g.
    ''' 45° and 500 gives 500.
    ''' </summary>
    Private Function GetProjectionFromOpeningWidth(ByVal AngleOfDeflection As Single, ByVal OpeningWidth As Single) As Single
        Return Tan(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * OpeningWidth
    End Function
    ''' <summary>
    ''' sin(angle) × frame width, e.g. 30° and 750 gives 375; used for the projection in every width
    ''' case.
    ''' </summary>
    Private Function GetProjectionFromFrameWidth(ByVal AngleOfDeflection As Single, ByVal FrameWidth As Single) As Single
        Return Sin(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * FrameWidth
    End Function
    Private Function GetOpeningWidthFromProjection(ByVal AngleOfDeflection As Single, ByVal Projection As Single) As Single
        Return Tan(MathHelpers.ConvertDegreesToRadians(AngleOfDeflection)) * Projection
    End Function
    ''' <summary>
    ''' cos(angle) × frame width, e.g. 60° and 800 gives 400.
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
    ''' Two of the NumberWide units are flankers, so 5 wide gives 3 center units; this value is the
    ''' divisor for center widths.
    ''' </summary>
    ReadOnly Property CenterUnitCount() As Integer
        Get
            Return NumberWide - 2
        End Get
    End Property

    ''' <summary>
    ''' Replacing the options takes effect at the next recalculation; no recalculation is triggered
    ''' here.
    ''' </summary>
    Property CalculationOptions() As BayCalculationOptions
        Get
            Return oCalculationOptions
        End Get
        Set(ByVal Value As BayCalculationOptions)
            oCalculationOptions = Value
        End Set
    End Property

    Property NumberWide() As Integer
        Get
            Return iNumberWide
        End Get
        Set(ByVal Value As Integer)
            iNumberWide = Value
            ' NumberOfWindowsWide has no case in RecalculateProperties, so widths are not
            ' redistributed here; the new CenterUnitCount is used at the next width recalculation.
            RecalculateProperties(StandardBayProperties.NumberOfWindowsWide)
        End Set
    End Property
    Property AngleOfDeflection() As Double
        Get
            Return dAngleOfDeflection
        End Get
        Set(ByVal Value As Double)
            dAngleOfDeflection = Value
            RecalculateProperties(StandardBayProperties.AngleOfDeflection)
        End Set
    End Property
    Property Projection() As Double
        Get
            Return dProjection
        End Get
        Set(ByVal Value As Double)
            dProjection = Value
            RecalculateProperties(StandardBayProperties.Projection)
        End Set
    End Property
    Property OverallOpeningWidth() As Double
        Get
            Return dOverallOpeningWidth
        End Get
        Set(ByVal Value As Double)
            dOverallOpeningWidth = Value
            RecalculateProperties(StandardBayProperties.OverallOpeningWidth)
        End Set
    End Property
    Property OverallOpeningHeight() As Double
        Get
            Return dOverallOpeningHeight
        End Get
        Set(ByVal Value As Double)
            dOverallOpeningHeight = Value
            RecalculateProperties(StandardBayProperties.OverallOpeningHeight)
        End Set
    End Property
    Property OverallFrameWidth() As Double
        Get
            Return dOverallFrameWidth
        End Get
        Set(ByVal Value As Double)
            dOverallFrameWidth = Value
            ' Shares its recalculation case with AngleOfDeflection, so both rebuild every width
            ' from the flanker frame proportion.
            RecalculateProperties(StandardBayProperties.OverallFrameWidth)
        End Set
    End Property
    Property OverallFrameHeight() As Double
        Get
            Return dOverallFrameHeight
        End Get
        Set(ByVal Value As Double)
            dOverallFrameHeight = Value
            RecalculateProperties(StandardBayProperties.OverallFrameHeight)
        End Set
    End Property
    Property FlankerUnitsOpeningWidth() As Double
        Get
            Return dFlankerUnitsOpeningWidth
        End Get
        Set(ByVal Value As Double)
            dFlankerUnitsOpeningWidth = Value
            RecalculateProperties(StandardBayProperties.FlankerUnitsOpeningWidth)
        End Set
    End Property
    Property FlankerUnitsOpeningHeight() As Double
        Get
            Return dFlankerUnitsOpeningHeight
        End Get
        Set(ByVal Value As Double)
            dFlankerUnitsOpeningHeight = Value
            RecalculateProperties(StandardBayProperties.CenterUnitOpeningHeight)
        End Set
    End Property
    Property FlankerUnitsFrameWidth() As Double
        Get
            Return dFlankerUnitsFrameWidth
        End Get
        Set(ByVal Value As Double)
            dFlankerUnitsFrameWidth = Value
            RecalculateProperties(StandardBayProperties.FlankerUnitsFrameWidth)
        End Set
    End Property
    Property FlankerUnitsFrameHeight() As Double
        Get
            Return dFlankerUnitsFrameHeight
        End Get
        Set(ByVal Value As Double)
            dFlankerUnitsFrameHeight = Value
            RecalculateProperties(StandardBayProperties.FlankerUnitsFrameHeight)
        End Set
    End Property
    Property CenterUnitOpeningWidth() As Double
        Get
            Return dCenterUnitsOpeningWidth
        End Get
        Set(ByVal Value As Double)
            dCenterUnitsOpeningWidth = Value
            RecalculateProperties(StandardBayProperties.CenterUnitOpeningWidth)
        End Set
    End Property
    Property CenterUnitOpeningHeight() As Double
        Get
            Return dCenterUnitsOpeningHeight
        End Get
        Set(ByVal Value As Double)
            dCenterUnitsOpeningHeight = Value
            RecalculateProperties(StandardBayProperties.CenterUnitOpeningHeight)
        End Set
    End Property
    Property CenterUnitFrameWidth() As Double
        Get
            Return dCenterUnitsFrameWidth
        End Get
        Set(ByVal Value As Double)
            dCenterUnitsFrameWidth = Value
            RecalculateProperties(StandardBayProperties.CenterUnitFrameWidth)
        End Set
    End Property
    Property CenterUnitFrameHeight() As Double
        Get
            Return dCenterUnitsFrameHeight
        End Get
        Set(ByVal Value As Double)
            dCenterUnitsFrameHeight = Value
            RecalculateProperties(StandardBayProperties.CenterUnitFrameHeight)
        End Set
    End Property
    ''' <summary>
    ''' A new proportion only affects later OverallOpeningWidth, OverallFrameWidth or
    ''' AngleOfDeflection recalculations.
    ''' </summary>
    Property FlankerOpeningProportion() As Double
        Get
            Return dFlankerOpeningProportion
        End Get
        Set(ByVal Value As Double)
            dFlankerOpeningProportion = Value
        End Set
    End Property
    Property FlankerFrameProportion() As Double
        Get
            Return dFlankerFrameProportion
        End Get
        Set(ByVal Value As Double)
            dFlankerFrameProportion = Value
        End Set
    End Property
End Class
