Imports ZALDETIA.BasicLibrary
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.ComponentClassLibrary
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia.PKLibrary.ManufacturerComponentLib
Imports ZALDETIA.WindowClassLibrary

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

    Private Class GrilleData
        Public Data As String
        Public AnsweredByValue As AnsweredBy
        Public Visible As Boolean
    End Class

    ''' <summary>Class containing information common to dimension logic.</summary>
    Public Class DimensionDrawingSettings

        ''' <summary>Draw width and/or height.</summary>
        Private m_overallDetails As New NonCS_DrawingLogic.DimensionDrawingDetail(True)

        ''' <summary>Draw dims for other stuff.</summary>
        Private m_individualDetails As New NonCS_DrawingLogic.DimensionDrawingDetail(True)

        ''' <summary>Draw glass details.</summary>
        Private m_glassDetails As New NonCS_DrawingLogic.DimensionDrawingDetail(False)

        ''' <summary>Miscellaneous details.</summary>
        Private m_miscDetails As New NonCS_DrawingLogic.DimensionDrawingDetail(False)

        ''' <summary>Draw Tip to Tip details.</summary>
        Private m_tipToTipDetails As New NonCS_DrawingLogic.DimensionDrawingDetail(True)

        ''' <summary>Draw dimension component info.</summary>
        Private m_dimensionDetails As New NonCS_DrawingLogic.DimensionDrawingDetail(False)

        ''' <summary>Draw ADP based dimension info.</summary>
        Private m_adpDetails As New NonCS_DrawingLogic.DimensionDrawingDetail(False)

        ''' <summary>Control if a dimension should be manually added to a Window's Primes
        ''' by the calling method.</summary>
        Private m_addToWindowPrimes As Boolean = False

        ''' <summary>Text to appended to the Primes/DimensionComponents.</summary>
        Private m_textSuffix As String = String.Empty

        ''' <summary>Specifies where dimension text should be located relative to the
        ''' dimension lines.</summary>
        Private m_displayType As New NonCS_DrawingLogic.DimensionDisplayTypes

        ''' <summary>Should DimensionComponents be attached to the WindowPrimes.</summary>
        ''' <remarks>Was unable to test the DimensionComponents with 
        ''' very mixed results.</remarks>
        Private m_useDimensionComponents As Boolean = False

        ''' <summary>Specifies if the values's measurementtype (ex: Metric/Decimal/Fractional) should be
        ''' respected or if the BackendMeasurementType should always be used.</summary>
        Private m_respectUserMeasurementType As Boolean = True

        ''' <summary>Deterims if the VALUES should be rounded or not.</summary>
        ''' <remarks>Older standard PKLibs had this code in effect.  Now that there
        ''' is no need to respond to tolerancing questions to allow for expected rounding, 
        ''' this doesn'T apparaently do aything.</remarks>
        Private m_roundValue As Boolean = True

        ''' <summary>Specifies the rounding tolerance. (Not used?)</summary>
        Private m_roundingTolerance As Single = 0.03125 '1/32nd

        ''' <summary>This was added to align the code more with the desire
        ''' to see Detail Drawings and Unit Drawings drawn facing axes direction.</summary>
        Private m_faceDimensionsOutward As Boolean = False

        ''' <summary>Create a new DimensionDrawingSettings with default values.</summary>
        Public Sub New()
            ' Dimension component heights go on the left, unlike the OppositeUnitShortSide
            ' default that the other details keep.
            m_dimensionDetails.HeightLocation = VerticalDimensionLocations.Left
        End Sub

        ''' <summary>Major width and/or height details.</summary>
        Public ReadOnly Property OverallDetails As DimensionDrawingDetail
            Get
                ' The property is read-only but returns the live instance. Callers change
                ' these details in place, as UpdateSettingFromQA does with Draw.
                Return m_overallDetails
            End Get
        End Property

        ''' <summary>Details for other dimensions.</summary>
        Public ReadOnly Property IndividualDetails As DimensionDrawingDetail
            Get
                Return m_individualDetails
            End Get
        End Property

        ''' <summary>Glass dimension details.</summary>
        Public ReadOnly Property GlassDetails As DimensionDrawingDetail
            Get
                Return m_glassDetails
            End Get
        End Property

        ''' <summary>Miscellaneous dimension details.</summary>
        Public ReadOnly Property MiscDetails As DimensionDrawingDetail
            Get
                Return m_miscDetails
            End Get
        End Property

        ''' <summary>Tip To Tip details.</summary>
        Public ReadOnly Property TipToTipDetails As DimensionDrawingDetail
            Get
                Return m_tipToTipDetails
            End Get
        End Property

        ''' <summary>Dimension component details.</summary>
        Public ReadOnly Property DimensionDetails As DimensionDrawingDetail
            Get
                Return m_dimensionDetails
            End Get
        End Property

        ''' <summary>Extended ADP details.</summary>
        Public ReadOnly Property AdpDetails As DimensionDrawingDetail
            Get
                Return m_adpDetails
            End Get
        End Property

        ''' <summary>Should a dimension be manually added to a Window's Primes
        ''' by the calling method.</summary>
        Public Property AddToWindowPrimes As Boolean
            Get
                Return m_addToWindowPrimes
            End Get
            Set(ByVal value As Boolean)
                m_addToWindowPrimes = value
            End Set
        End Property

        ''' <summary>Should the display type be based decimal or fractional values.</summary>
        Public Property DisplayType As NonCS_DrawingLogic.DimensionDisplayTypes
            Get
                Return m_displayType
            End Get
            Set(ByVal value As NonCS_DrawingLogic.DimensionDisplayTypes)
                If m_displayType <> value Then m_displayType = value
            End Set
        End Property

        ''' <summary>Should the dimension values be respected or should the BackendMeasurementType be used.</summary>
        Public Property RespectUserMeasurementType As Boolean
            Get
                Return m_respectUserMeasurementType
            End Get
            Set(ByVal value As Boolean)
                If m_respectUserMeasurementType <> value Then m_respectUserMeasurementType = value
            End Set
        End Property

        ''' <summary>Should values shown on dimensions be rounded to the nearest increment.</summary>
        ''' <remarks>This does not appear to do anything...</remarks>
        <Obsolete("The RoundValue flag is not respected anywhere in standard PK.")>
        Public Property RoundValue As Boolean
            Get
                Return m_roundValue
            End Get
            Set(ByVal value As Boolean)
                If m_roundValue <> value Then m_roundValue = value
            End Set
        End Property

        ''' <summary>The value to round the values to if RoundValue is set to True.</summary>
        Public Property RoundingTolerance As Single
            Get
                Return m_roundingTolerance
            End Get
            Set(ByVal value As Single)
                If m_roundingTolerance <> value Then m_roundingTolerance = value
            End Set
        End Property

        ''' <summary>Should the dimension be drawing facing outward.</summary>
        ''' <remarks>This assumes the unit is facing Axes direction 0 or Modified Direction 0.</remarks>
        Public Property FaceDimensionsOutward As Boolean
            Get
                Return m_faceDimensionsOutward
            End Get
            Set(ByVal value As Boolean)
                If m_faceDimensionsOutward <> value Then m_faceDimensionsOutward = value
            End Set
        End Property

        ''' <summary>Should DimensionComponents be attached to the WindowPrimes.</summary>
        Public Property UseDimensionComponents As Boolean
            Get
                Return m_useDimensionComponents
            End Get
            Set(ByVal value As Boolean)
                m_useDimensionComponents = value
            End Set
        End Property

        ''' <summary>Suffix to add to the dimension/Prime text.</summary>
        ''' <remarks>This should be set to inches mark: """" or no additional
        ''' text to add.</remarks>
        Public Property TextSuffix As String
            Get
                Return m_textSuffix
            End Get
            Set(ByVal value As String)
                m_textSuffix = value
            End Set
        End Property

        ''' <summary>Update the drawing settings based on Drawing related questions.</summary>
        Public Function UpdateSettingFromQA(ByVal sourceWrap As MIREVELWrapping) As Boolean
            ' The defaults are restored before the questions are read. This way a question
            ' that is now missing or unanswered does not leave an older value in place. The
            ' Draw flags are not reset here.
            Me.DisplayType = DimensionDisplayTypes.DecimalDisplay
            Me.RespectUserMeasurementType = True
            ' 0.03125 is 1/32, the same as the field's initial value.
            Me.RoundingTolerance = 0.03125

            Dim drawGroup As QuestionGroup = sourceWrap.QuestionGroups("Drawing")

            ' Without a "Drawing" group, the defaults above are kept and every Draw flag stays
            ' as it was.
            If drawGroup IsNot Nothing Then

                'Get DisplayType/Tolerance
                Dim drawTypeQuestion As Question = drawGroup.Questions("Display Type")
                If drawTypeQuestion IsNot Nothing AndAlso drawTypeQuestion.CurrentAnswer IsNot Nothing Then
                    Dim answerName As String = drawTypeQuestion.CurrentAnswer.BackendName
                    If answerName = "Decimal" Then
                        Me.DisplayType = DimensionDisplayTypes.DecimalDisplay
                    ElseIf answerName = "Fractional" Then
                        Me.DisplayType = DimensionDisplayTypes.FractionalDisplay
                    End If
                    'Override what the global preference was set to with what the U/I control was set to 
                    Me.RespectUserMeasurementType = False
                    Me.RoundingTolerance = 0.015625
                End If

                ' This is read after Display Type, so a Tolerance question overrides the 1/64
                ' value. Only the question's presence is checked, not whether it has an
                ' answer.
                drawTypeQuestion = drawGroup.Questions("Tolerance")
                If Not IsNothing(drawTypeQuestion) Then
                    Me.RoundingTolerance = drawTypeQuestion.CurrentFloatValue
                    Me.RespectUserMeasurementType = False
                End If

                'Get Dimension Category
                drawTypeQuestion = drawGroup.Questions("Drawing Dimensions")
                If drawTypeQuestion IsNot Nothing AndAlso drawTypeQuestion.CurrentAnswer IsNot Nothing Then
                    'Clear settings before checking
                    Me.OverallDetails.Draw = False
                    Me.IndividualDetails.Draw = False

                    Me.GlassDetails.Draw = False
                    Me.MiscDetails.Draw = False

                    ' InStr is a substring match, so a single answer containing both "Overall"
                    ' and "Individual" turns both on.
                    If InStr(drawTypeQuestion.CurrentStringValue, "Overall") > 0 Then Me.OverallDetails.Draw = True
                    If InStr(drawTypeQuestion.CurrentStringValue, "Individual") > 0 Then Me.IndividualDetails.Draw = True
                End If
            End If

            ' The result is always False, whatever was read.
            Return False
        End Function

        ''' <summary>Based on the unit's settings and global settings, select the default
        ''' text suffix.</summary>
        Public Sub DefaultTextSuffix(ByVal dataAccess As Data.IDataAccess)
            ' The suffix is cleared first, so a measurement type not listed below gives no
            ' suffix.
            Me.TextSuffix = String.Empty
            Dim userMeasurementType As ManufacturerMeasurementTypes
            'Set up string to display w followed but the appropriate Text Symbol (" if INCH, blank if decimal, nothing if MM).
            If RespectUserMeasurementType Then
                userMeasurementType = dataAccess.UserMeasurementType
            Else
                userMeasurementType = dataAccess.BackendMeasurementType
            End If


            Select Case userMeasurementType
                Case ManufacturerMeasurementTypes.DecimalInch, ManufacturerMeasurementTypes.Fraction
                    ' Chr(34) is the double quote, used as the inch mark for both decimal and
                    ' fractional inches.
                    Me.TextSuffix = Chr(34)
                Case ManufacturerMeasurementTypes.Milimeter
                    Me.TextSuffix = String.Empty
                Case ManufacturerMeasurementTypes.DecimalFoot
                    Me.TextSuffix = "'"
            End Select
        End Sub

        ''' <summary>Get an XML safe representation of the display type name.</summary>
        Public Function GetDisplayTypeName() As String
            ' These names match the Display Type answer names checked in UpdateSettingFromQA.
            ' Any other display type gives an empty string.
            Select Case Me.DisplayType
                Case DimensionDisplayTypes.DecimalDisplay
                    Return "Decimal"
                Case DimensionDisplayTypes.FractionalDisplay
                    Return "Fractional"
                Case Else
                    Return String.Empty
            End Select
        End Function
    End Class

    ''' <summary>Class to track additional information on a grille bar specific to
    ''' how it is oriented/cut.</summary>
    <Obsolete("Suspected to be unused")>
    Public Class GrilleBarDetails
        Private oBisectionType As GrilleBarBisectionTypes = GrilleBarBisectionTypes.NotSpecified

        ''' <summary>Specifies how the grille bar is located relative to the bar's
        ''' initial line component.</summary>
        Public Property BisectionType As GrilleBarBisectionTypes
            Get
                Return oBisectionType
            End Get
            Set(ByVal value As GrilleBarBisectionTypes)
                If Me.oBisectionType <> value Then
                    Me.oBisectionType = value
                End If
            End Set
        End Property
    End Class

    Partial Public Class DimensionDrawingDetail
        'Is this set of dimensions to be drawn?
        Private bDraw As Boolean = True

        'Color to dimension lines
        Private oColor As Color = Color.White

        'Font size for the dimensions.
        Private iFontSize As Integer = 10

        'Font family for the dimension labels.
        Private sFontFamily As String = "Arial"

        'Is the width to be shown?
        Private bShowWidth As Boolean = True

        'Is the height to be shown?
        Private bShowHeight As Boolean = True

        'Is the short side to be shown?
        Private bShowShortSide As Boolean = True

        'Is the radius to be shown?
        Private bShowRadius As Boolean = True

        'Is the frame's Major Radius to be shown?
        Private bShowFrameMajorRadius As Boolean = True

        'Is the frame's Minor/Max Radius to be shown?
        Private bShowFrameMinorRadius As Boolean = True

        'Where should the width show up?
        Private oWidthLocation As HorizontalDimensionLocations = HorizontalDimensionLocations.Bottom

        'Where should the height show up?
        Private oHeightLocation As VerticalDimensionLocations = NonCS_DrawingLogic.VerticalDimensionLocations.OppositeUnitShortSide

        ''' <summary>Should the dimension drawn indicating the width use
        ''' its default direction or the opposite direction.</summary>
        Private m_oWidthFacingDirection As DimensionFacingDirections = DimensionFacingDirections.Standard

        ''' <summary>Should the dimension drawn indicating the height use
        ''' its default direction or the opposite direction.</summary>
        Private m_oHeightFacingDirection As DimensionFacingDirections = DimensionFacingDirections.Standard

        ''' <summary>Create a new DimensionDrawingDetail with default settings.</summary>
        Public Sub New()
        End Sub

        ''' <summary>Create a new DimensionDrawingDetail with a specific draw value.</summary>
        ''' <param name="NewDraw">Should the dimension be drawn.</param>
        Public Sub New(ByVal NewDraw As Boolean)
            Me.New()
            ' The Draw value is applied after the field defaults, which set it to True.
            Me.Draw = NewDraw
        End Sub

        ''' <summary>Color to dimension lines</summary>
        Public Property Color As Color
            Get
                Return oColor
            End Get
            Set(ByVal value As Color)
                If Not oColor = value Then
                    oColor = value
                End If
            End Set
        End Property

        ''' <summary>Font size for the dimensions.</summary>
        Public Property FontSize As Integer
            Get
                Return Me.iFontSize
            End Get
            Set(ByVal value As Integer)
                If Me.iFontSize <> value Then
                    Me.iFontSize = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>Defines a component that is to be drawn for a Dimension.</summary>
    Protected Class DrawDimensionClass
        'Text to display.
        Private m_sDisplay As String

        'Dimension start point.
        Private m_fStart As Single

        'Dimension end point.
        Private m_fEnd As Single

        'The line that the start and end points are drawn on.
        Private m_fLine As Single

        'Font size for the dimensions.
        Private m_iFontSize As Integer

        'Font family for the dimension labels.
        Private m_sFontFamily As String

        'Length of short point guide-line the start of the dimension.
        Private m_fGuide1 As Single

        'Length of short point guide-line the start of the dimension.
        Private m_fGuide2 As Single

        ''' <summary>The distance the text should be offset from the line
        ''' the start and end points are being drawn on to.</summary>
        Private m_fTextOffset As Single

        'Color to dimension lines
        Private m_oColor As Color

        ''' <summary>Class to track a dimension that is to be drawn.</summary>
        Public Sub New()
        End Sub

        ''' <summary>Class to track a dimension that is to be drawn.</summary>
        ''' <param name="drawSettings">Specifies additional settings.</param>
        Public Sub New(ByVal drawSettings As DimensionDrawingDetail)
            ' Only font size, family and color are copied. Coordinates, guide lengths and text
            ' offset start at zero, and the text starts as Nothing.
            FontSize = drawSettings.FontSize
            FontFamily = drawSettings.FontFamily
            Color = drawSettings.Color
        End Sub

        ''' <summary>Text to display.</summary>
        Public Property DisplayText() As String
            Get
                Return m_sDisplay
            End Get
            Set(ByVal value As String)
                m_sDisplay = value
            End Set
        End Property

        ''' <summary>The line coordinate where the dimension starts.</summary>
        ''' <remarks>Either for the X or Y coordinate depending on the dimension orientation.</remarks>
        Public Property StartCoordinate() As Single
            Get
                Return m_fStart
            End Get
            Set(ByVal value As Single)
                m_fStart = value
            End Set
        End Property

        ''' <summary>The line coordinate where the dimension ends.</summary>
        ''' <remarks>Either for the X or Y coordinate depending on the dimension orientation.</remarks>
        Public Property EndCoordinate() As Single
            Get
                Return m_fEnd
            End Get
            Set(ByVal value As Single)
                m_fEnd = value
            End Set
        End Property

        ''' <summary>Sets the location of the line this line is to be drawn on.</summary>
        ''' <remarks>Either for the X or Y coordinate depending on the dimension orientation.</remarks>
        Public Property LineCoordindate() As Single
            Get
                Return m_fLine
            End Get
            Set(ByVal value As Single)
                m_fLine = value
            End Set
        End Property

        ''' <summary>Font size for the dimensions.</summary>
        Public Property FontSize As Integer
            Get
                Return m_iFontSize
            End Get
            Set(ByVal value As Integer)
                If m_iFontSize <> value Then
                    m_iFontSize = value
                End If
            End Set
        End Property

        ''' <summary>Font family for the dimension labels.</summary>
        Public Property FontFamily As String
            Get
                Return m_sFontFamily
            End Get
            Set(ByVal value As String)
                If m_sFontFamily <> value Then
                    m_sFontFamily = value
                End If
            End Set
        End Property

        ''' <summary>Color to dimension lines</summary>
        Public Property Color() As Color
            Get
                Return m_oColor
            End Get
            Set(ByVal value As Color)
                If m_oColor <> value Then
                    m_oColor = value
                End If
            End Set
        End Property

        ''' <summary>Length of short point guide-line the start of the dimension.</summary>
        Public Property StartPointGuideLength() As Single
            Get
                Return m_fGuide1
            End Get
            Set(ByVal value As Single)
                m_fGuide1 = value
            End Set
        End Property

        ''' <summary>Length of short point guide-line the end of the dimension.</summary>
        Public Property EndPointGuideLength() As Single
            Get
                Return m_fGuide2
            End Get
            Set(ByVal value As Single)
                m_fGuide2 = value
            End Set
        End Property

        ''' <summary>The distance the text should be offset from the line
        ''' the start and end points are being drawn on to.</summary>
        Public Property TextOffset() As Single
            Get
                Return m_fTextOffset
            End Get
            Set(ByVal value As Single)
                m_fTextOffset = value
            End Set
        End Property

        ''' <summary>The length of the line created from StartCoordinate to EndCoordinate.</summary>
        Public ReadOnly Property Length As Double
            Get
                ' The length is absolute, so swapping start and end changes neither the length
                ' nor the order from CompareByLength.
                Return Math.Abs(Me.EndCoordinate - Me.StartCoordinate)
            End Get
        End Property

        ''' <summary>Do a value swap between StartCoordinate/EndCoordinate and
        ''' StartPointGuideLength/EndPointGuideLength.</summary>
        Public Sub SwapStartEndCoordindates()
            Dim swap As Single = Me.StartCoordinate
            Me.StartCoordinate = Me.EndCoordinate
            Me.EndCoordinate = swap

            ' The guide lengths are swapped too, so each guide stays with its own point.
            swap = Me.StartPointGuideLength
            Me.StartPointGuideLength = Me.EndPointGuideLength
            Me.EndPointGuideLength = swap
        End Sub

        ''' <summary>Create a dimension component based on the assigned
        ''' values.</summary>
        ''' <param name="orientation">The orientation of the dimension.</param>
        ''' <returns>A properly filled in component.</returns>
        Public Function GenerateComponent(ByVal orientation As DimensionOrientation) As DimensionComponent
            Dim startPoint As PointD
            Dim endPoint As PointD

            ' Horizontal dimensions use start and end as X, with the line as Y. Vertical
            ' dimensions use the reverse. Angled or any other orientation throws.
            Select Case orientation
                Case DimensionOrientation.Horizontal
                    startPoint = New PointD(Me.StartCoordinate, Me.LineCoordindate)
                    endPoint = New PointD(Me.EndCoordinate, Me.LineCoordindate)
                Case DimensionOrientation.Vertical
                    startPoint = New PointD(Me.LineCoordindate, Me.StartCoordinate)
                    endPoint = New PointD(Me.LineCoordindate, Me.EndCoordinate)
                Case Else
                    Throw New NotImplementedException($"Creating a dimension component for a line with {orientation} orientation is not implemented.")
            End Select

            ' Guide lengths and TextOffset are not passed to the component, and the font style
            ' is always Regular.
            Dim component As New DimensionComponent(New LineComponent(startPoint, endPoint, False))
            component.FontSize = Me.FontSize
            component.FontFamily = Me.FontFamily
            component.FontStyle = FontStyle.Regular
            component.DimensionColor = Me.Color
            component.Text = Me.DisplayText

            Return component
        End Function

        ''' <summary>Compare two dimensions line lengths</summary>
        ''' <param name="x">One dimension components</param>
        ''' <param name="y">Another dimension component.</param>
        Public Shared Function CompareByLength(ByVal x As DrawDimensionClass, ByVal y As DrawDimensionClass) As Integer
            ' This orders dimensions by ascending length when passed to List.Sort.
            Return x.Length.CompareTo(y.Length)
        End Function

        ''' <summary>Compare if two line segments are equal.</summary>
        Public Class EqualityComparer
            Implements IEqualityComparer(Of DrawDimensionClass)
            ''' <summary>
            ''' The only constructor replaces this default with the tolerance it is given.
            ''' </summary>
            Private fTol As Single = 0.001

            Public Sub New(ByVal tolerance As Single)
                fTol = tolerance
            End Sub

            Public Overloads Function Equals(ByVal x As DrawDimensionClass, ByVal y As DrawDimensionClass) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of DrawDimensionClass).Equals
                ' LineCoordindate is not compared. Two dimensions with the same ends and text
                ' on different lines therefore count as equal, and a de-duplicating pass keeps
                ' only one of them.
                Return EqualWithinTolerance(x.StartCoordinate, y.StartCoordinate, fTol) _
                    AndAlso EqualWithinTolerance(x.EndCoordinate, y.EndCoordinate, fTol) _
                    AndAlso x.DisplayText = y.DisplayText
            End Function

            Public Overloads Function GetHashCode(ByVal obj As DrawDimensionClass) As Integer Implements System.Collections.Generic.IEqualityComparer(Of DrawDimensionClass).GetHashCode
                ' Only the text is hashed. Coordinates that are equal within the tolerance can
                ' still round to different steps, so they cannot take part in the hash.
                Return If(obj.DisplayText, String.Empty).GetHashCode
            End Function
        End Class
    End Class

    ''' <summary>Class to hold information about a window that should be used to populate
    ''' the appropriate Prime information for dimensioning for a Dimension Detail section.</summary>
    Protected Class DimensionDetailSectionInfo

        Private m_drawNumber As Integer
        Private m_name As String
        Private m_unit As AWindow

        ''' <summary>Create a new DimensionDetailSectionInfo.</summary>
        ''' <param name="sourceUnit">The Unit the information is related to.</param>
        ''' <param name="drawMeNumber">The Draw# to use.</param>
        ''' <param name="sectionName">The section name to use.</param>
        Public Sub New(ByVal sourceUnit As AWindow, ByVal drawMeNumber As Integer, ByVal sectionName As String)
            m_unit = sourceUnit
            m_name = sectionName
            m_drawNumber = drawMeNumber
        End Sub

        ''' <summary>The Draw# to use.</summary>
        Public Property DrawNumber As Integer
            Get
                Return m_drawNumber
            End Get
            Set(ByVal value As Integer)
                m_drawNumber = value
            End Set
        End Property

        ''' <summary>The section name to use.</summary>
        Public Property Name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        ''' <summary>The Unit the information is related to.</summary>
        Public Property Unit As AWindow
            Get
                Return m_unit
            End Get
            Set(ByVal value As AWindow)
                m_unit = value
            End Set
        End Property

        ''' <summary>Whether the Unit lies hidden underneath its parent, and so gets no detail dimensions.</summary>
        Public Property IsHiddenUnderneathParent As Boolean
    End Class

    ''' <summary>Create a layer holding a dimension line for a grille.</summary>
    Private Function DrawGrilleDimensionLine(ByVal StartX As Single, ByVal StartY As Single, ByVal EndX As Single, ByVal EndY As Single, ByVal DimOffset As Single, ByVal DimOrientation As GrilleBOMLogic.DimOrient, ByVal TextHeight As Single, ByVal RoundOutput As Boolean, Optional ByVal DimText As String = "", Optional ByVal ShowLines As Boolean = True) As LayerContainer
        Dim layer As New LayerContainer("x")
        Dim line As LineSegment
        Dim dimValue As Single
        Dim orientation As DorroTo.RenderControl.Primes.DimensionOrientation

        ' A non-empty DimText is used exactly as given, and none of the rounding below is
        ' applied to it.
        If Len(DimText) <= 0 Then
            ' When the caller gives no text, the label is the straight-line distance between
            ' the endpoints, whatever the orientation. For example, (0,0) to (3,4) gives 5.
            dimValue = CSng(Math.Sqrt((StartX - EndX) ^ 2 + (StartY - EndY) ^ 2))
            If RoundOutput Then
                ' With RoundOutput the length snaps to the nearest 1/16. CLng rounds halves to
                ' even, so 10.03125 / 0.0625 = 160.5 becomes 160, giving 10.0, while 10.09375
                ' / 0.0625 = 161.5 becomes 162, giving 10.125.
                dimValue = CSng(CLng(dimValue / 0.0625) * 0.0625)
            End If
            dimValue = CSng(Math.Round(dimValue, 4))
            ' A fraction longer than three digits is cut to three places, not rounded. For
            ' example, 10.0625 is shown as 10.062 and 2.4375 as 2.437. Shorter fractions pass
            ' through Math.Round unchanged.
            If InStr(CStr(dimValue), ".") > 0 Then
                Dim decimals As String = Mid(CStr(dimValue), InStr(CStr(dimValue), ".") + 1)
                If Len(decimals) > 3 Then
                    dimValue = CSng(Mid(CStr(dimValue), 1, InStr(CStr(dimValue), ".") + 3))
                Else
                    dimValue = CSng(Math.Round(dimValue, 3))
                End If
            Else
                ' A whole value such as 12 has no decimal point in its text, so it stays 12.
                dimValue = CSng(Math.Round(dimValue, 0))
            End If
            ' DimText holds only the number. No unit suffix is added here.
            DimText = CStr(dimValue)
        End If

        ' A DimOrient value other than these three leaves orientation at its default value.
        Select Case DimOrientation
            Case GrilleBOMLogic.DimOrient.Angled
                orientation = DorroTo.RenderControl.Primes.DimensionOrientation.Angle
            Case GrilleBOMLogic.DimOrient.Horizontal
                orientation = DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal
            Case GrilleBOMLogic.DimOrient.Vertical
                orientation = DorroTo.RenderControl.Primes.DimensionOrientation.Vertical
        End Select

        line = New LineSegment()
        line.StartX = StartX
        line.StartY = StartY
        line.EndX = EndX
        line.EndY = EndY
        ' Both endpoints move by the same vector, so the dimension runs parallel to the bar,
        ' DimOffset away from it, and keeps the measured length.
        line = OffsetLine(line, DimOffset)

        ' Font size 10, white, Arial and the zero values are fixed here.
        ' DimensionDrawingSettings is not consulted for grille dimensions.
        layer.AddPrime(New DrawDimensionLine(line.StartX, line.StartY, line.EndX, line.EndY, 0, DimText, 10, Color.White, "Arial", 0, orientation, ShowLines))
        Return layer
    End Function

    ''' <summary>Move a line sideways by the given distance.</summary>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim angle As Double
        Dim result As New LineSegment()
        angle = GrilleBOMLogic.GetAngle(oLine)
        ' The shift vector (sin a, -cos a) always has length oDist. Math.Sin and Math.Cos take
        ' radians, so for a = 0 the line moves by -oDist in Y only, and for a = pi/2 by +oDist
        ' in X only.
        result.StartX = CSng(oLine.StartX + oDist * Math.Sin(angle))
        result.StartY = CSng(oLine.StartY - oDist * Math.Cos(angle))
        result.EndX = CSng(oLine.EndX + oDist * Math.Sin(angle))
        result.EndY = CSng(oLine.EndY - oDist * Math.Cos(angle))
        Return result
    End Function

    ''' <summary>Order the points by their distance from the first point.</summary>
    Private Function SortPoints(ByVal PointA() As Point, ByVal Orient As GrilleBOMLogic.DimOrient) As Point()
        Dim closestDistance As Double
        Dim index As Integer
        Dim closestPoint As Point
        Dim lastDistance As Double
        Dim sortedPoints(0) As Point
        ' The first point is always kept first and is never tested against the X and Y filter.
        ' An empty array fails here, on PointA(0).
        sortedPoints(0) = PointA(0)
        lastDistance = 0
        Dim distance As Double

        ' Each pass takes the nearest point that is strictly farther than the one taken last.
        ' UBound(PointA) passes are enough to take every remaining point once.
        For pass As Integer = 1 To UBound(PointA)
            closestDistance = 0
            closestPoint = Nothing
            For index = 1 To UBound(PointA)
                ' Points with X or Y at or below zero are skipped, so they never appear after
                ' the first entry. In Horizontal or Vertical mode, points lying before the
                ' first point give a distance that is not above zero, so they are dropped as
                ' well. The result can be shorter than the input.
                If PointA(index).X > 0 And PointA(index).Y > 0 Then
                    Select Case Orient
                        Case GrilleBOMLogic.DimOrient.Angled
                            distance = Math.Sqrt((sortedPoints(0).X - PointA(index).X) ^ 2 + (sortedPoints(0).Y - PointA(index).Y) ^ 2)
                        Case GrilleBOMLogic.DimOrient.Horizontal
                            distance = PointA(index).X - sortedPoints(0).X
                        Case GrilleBOMLogic.DimOrient.Vertical
                            distance = PointA(index).Y - sortedPoints(0).Y
                    End Select
                    ' A closestDistance of 0 means no candidate has been found yet in this
                    ' pass. Because the comparison is strict, a tie goes to the lower index.
                    ' For example, with Horizontal from (1,1) and the points (5,2), (3,2),
                    ' (3,7), the result is (1,1), (3,2), (5,2). (3,7) is dropped because its
                    ' distance of 2 equals that of (3,2).
                    If distance > lastDistance And (closestDistance = 0 Or distance < closestDistance) Then
                        closestPoint = PointA(index)
                        closestDistance = distance
                    End If
                End If
            Next

            ' Nothing here means that no candidate was found in this pass.
            If closestPoint IsNot Nothing Then
                ReDim Preserve sortedPoints(UBound(sortedPoints) + 1)
                sortedPoints(UBound(sortedPoints)) = closestPoint
                Select Case Orient
                    Case GrilleBOMLogic.DimOrient.Angled
                        ' lastDistance is measured the same way as distance above. If the two
                        ' measures differed, the next pass would compare unlike values.
                        lastDistance = Math.Sqrt((sortedPoints(0).X - closestPoint.X) ^ 2 + (sortedPoints(0).Y - closestPoint.Y) ^ 2)
                    Case GrilleBOMLogic.DimOrient.Horizontal
                        lastDistance = closestPoint.X - sortedPoints(0).X
                    Case GrilleBOMLogic.DimOrient.Vertical
                        lastDistance = closestPoint.Y - sortedPoints(0).Y
                End Select
            End If
        Next

        Return sortedPoints
    End Function

    ''' <summary>Attach the drawing related event handlers to an ADP.</summary>
    ''' <param name="adp">The ADP to attach the handlers to.</param>
    Public Sub AddAdpEventHandlers(ByVal adp As AAdvacnedDrawingParametric)
        ' Removing before adding keeps a single subscription per handler when this is called
        ' again for the same ADP. RemoveHandler for a handler that is not attached does
        ' nothing.
        RemoveHandler adp.RequestDrawingSettings, AddressOf AdpRequestDrawingSettings
        AddHandler adp.RequestDrawingSettings, AddressOf AdpRequestDrawingSettings
        RemoveHandler adp.DeterminingSyncingRequiredForDrawing, AddressOf AdpDeterminingSyncingRequiredForDrawing
        AddHandler adp.DeterminingSyncingRequiredForDrawing, AddressOf AdpDeterminingSyncingRequiredForDrawing
        RemoveHandler adp.SyncingFromAssignedDrawing, AddressOf AdpSyncingFromAssignedDrawing
        AddHandler adp.SyncingFromAssignedDrawing, AddressOf AdpSyncingFromAssignedDrawing
    End Sub

    ''' <summary>Redirect a Request Drawing settings event to the correct method to handle it.</summary>
    Private Sub AdpRequestDrawingSettings(sender As Object, e As AAdvacnedDrawingParametric.RequestDrawingInfoEventArgs)
        ' TryCast yields Nothing when the sender is not an AAdvacnedDrawingParametric, and
        ' that Nothing is passed on as sourceAdp.
        Me.AdpRequestDrawingSettings(TryCast(sender, AAdvacnedDrawingParametric), e.Unit, e.DrawingInfo, e.DetailId)
    End Sub

    ''' <summary>Handle the drawing information request for an ADP.</summary>
    ''' <param name="sourceAdp">The requesting ADP.</param>
    ''' <param name="unit">The Unit the ADP is associated with.</param>
    ''' <param name="drawingInfo">The returned drawing information.</param>
    Public Overridable Sub AdpRequestDrawingSettings(ByVal sourceAdp As AAdvacnedDrawingParametric, ByVal unit As WeltaRia.AWindow, ByRef drawingInfo As DrawingInformation, ByVal detailId As Integer)
        ' Derived classes can override this to change what the ADP receives. The base fills
        ' drawingInfo from the detail drawing for detailId.
        Me.GetDrawingInformationForDetailDrawing(unit, drawingInfo, detailId)
    End Sub

    ''' <summary>Handle a request for drawing sync check event from an ADP.</summary>
    ''' <param name="sender">The sending object.</param>
    ''' <param name="e">The event arguments.</param>
    Private Sub AdpDeterminingSyncingRequiredForDrawing(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DeterminingDrawingSyncRequiredEventArgs)
        ' The returned flag becomes e.Handled, and e.SyncRequired is passed ByRef. The base
        ' returns False and leaves syncRequired alone, so the event stays unhandled.
        e.Handled = Me.AdpDeterminingSyncingRequiredForDrawing(TryCast(sender, AAdvacnedDrawingParametric), e.PropertyName, e.Parameters, e.SyncRequired)
    End Sub

    ''' <summary>Handle a sync requirement check event from an ADP.</summary>
    ''' <param name="sourceAdp">The ADP requesting the check.</param>
    ''' <param name="propertyName">The name of the parameter that may want to be synced.</param>
    ''' <param name="parameters">The ADP's list of parameter details.</param>
    ''' <param name="syncRequired">If the value should be synced.</param>
    ''' <returns>False</returns>
    Public Overridable Function AdpDeterminingSyncingRequiredForDrawing(ByVal sourceAdp As AAdvacnedDrawingParametric, ByVal propertyName As String, ByVal parameters As ParametricParameterList, ByRef syncRequired As Boolean) As Boolean
        ' Returning False reports the check as not handled, and syncRequired keeps the value
        ' it came in with.
        Return False
    End Function


    ''' <summary>Handle the event of an ADP wanting to sync from another ADP.</summary>
    ''' <param name="sender">The requesting AdvancedDrawingParametric.</param>
    ''' <param name="e">The information about what to sync.</param>
    Private Sub AdpSyncingFromAssignedDrawing(ByVal sender As Object, ByVal e As AAdvacnedDrawingParametric.DrawingSyncEventArgs)
        ' This follows the same pattern. The base override returns False, so no value is
        ' synced by this class itself.
        e.Handled = Me.AdpSyncingFromAssignedDrawing(TryCast(sender, AAdvacnedDrawingParametric), e.PropertyName, e.Parameters)
    End Sub

    ''' <summary>Handle a request to sync a value.  This is where a control is drawn
    ''' on a different window and then pulled from the drawing to be applied
    ''' as a parameter.</summary>
    ''' <param name="sourceAdp">The ADP.</param>
    ''' <param name="propertyName">The proeprty name that should be synced.</param>
    ''' <param name="parameters">The ADP's list of parameters.</param>
    ''' <returns>False.</returns>
    Public Overridable Function AdpSyncingFromAssignedDrawing(ByVal sourceAdp As AAdvacnedDrawingParametric, ByVal propertyName As String, ByVal parameters As ParametricParameterList) As Boolean
        Return False
    End Function

End Class
