' Draws a sliding multi-panel door as named drawing layers built from the parameter list m_AL: the
' outside frame across the whole track, optional pockets at either end, the frame-to-panel
' opening, and for each panel its outline, glass, daylight opening and an operation symbol. Each
' parameter is read lazily through a private property and cached in a field, with NotSetSingle, a
' NotSet enum member or a flag marking values not yet read. PanelInfoList builds one PanelInfo per
' panel from numbered parameters, and DrawMeLayers walks that list left to right. It insets one
' Rectangle from panel to glass to daylight opening and copies the glass and opening outlines into
' the inherited glass list. The operation string supplies one character per panel, with a '|'
' marking a meeting point that shifts the character lookup for later panels, and DrawOperation
' turns each character into arrow or casement shapes.
Imports WeltaRia
Imports DorroTo.RenderControl.Primes

Public Class MultiPanelDoor
    Inherits Parametric

#Region "Constants"
    ''' <summary>
    ''' Marks a cached Single as not read yet. The lazy getters compare against it, so a parameter
    ''' whose real value is Single.MinValue is looked up again on every access.
    ''' </summary>
    Private Const NotSetSingle As Single = Single.MinValue
#End Region

#Region "Private Member Variables"
    ''' <summary>
    ''' Each cached parameter value starts at its not-set marker and is filled on the first read of
    ''' the matching property below.
    ''' </summary>
    Private m_fStartX As Single = NotSetSingle
    ''' <summary>
    ''' Left edge of the door opening. It is StartX moved right by PocketLength when a pocket sits
    ''' at the left end.
    ''' </summary>
    Private m_fDoorStartX As Single = NotSetSingle
    Private m_fStartY As Single = NotSetSingle
    Private m_fFrameWidth As Single = NotSetSingle
    Private m_fFrameHeight As Single = NotSetSingle
    Private m_fTrackLength As Single = NotSetSingle
    Private m_sOperation As String = Nothing
    ''' <summary>
    ''' The enum field starts at its zero value, so the separate flag records that the lookup has
    ''' run and keeps it from repeating.
    ''' </summary>
    Private m_eProductType As ProductTypes
    Private m_bProductTypeSet As Boolean = False
    Private m_ePocketLocation As PocketLocations = PocketLocations.NotSet
    Private m_fPocketLength As Single = NotSetSingle
    Private m_oFrameOffsets As GenericOffsets = Nothing
    ''' <summary>
    ''' Built once from m_AL and the operation string, with one PanelInfo per panel in left-to-right
    ''' order.
    ''' </summary>
    Private m_lPanelOffsets As PanelInfoList = Nothing
    ''' <summary>
    ''' As with the product type, a flag rather than a sentinel value records that the fill style
    ''' has been read.
    ''' </summary>
    Private m_ePocketFillStyle As PrimeFill
    Private m_bPocketFillStyleSet As Boolean = False
    Private m_eCalculationType As WidthCalculationTypes = WidthCalculationTypes.NotSet
    Private m_eOperationStyle As OperationStyles = OperationStyles.NotSet
#End Region

    ''' <summary>
    ''' Layer titles. The format strings take the 1-based panel number, so the glass of panel 2 goes
    ''' on layer "Panel 2 Glass".
    ''' </summary>
    Private Class LayerNames
        Public Const OutsideFrame As String = "Outside Frame"
        Public Const FrameToPanel As String = "Frame to Panel"
        Public Const Pockets As String = "Pocket(s)"

        Public Const PanelFormat As String = "Panel {0}"
        Public Const PanelGlassFormat As String = "Panel {0} Glass"
        Public Const PanelDloFormat As String = "Panel {0} Daylight Opening"
        Public Const PanelOperationFormat As String = "Panel {0} Operation"
    End Class

    ''' <summary>
    ''' Parameter keys read from m_AL. Per-panel keys are built with PanelParameterNameFormat, so
    ''' the glass head offset of panel 3 is looked up as "Panel 3 Glass Head Offset".
    ''' </summary>
    Private Class ParamNames
        Public Const StartX As String = "StartX"
        Public Const StartY As String = "StartY"
        Public Const FrameWidth As String = "Frame Width"
        Public Const FrameHeight As String = "Frame Height"
        Public Const NumberOfPanels As String = "Number of Panels"

        Public Const FtpRightSide As String = "Frame To Panel Right Side Offset"
        Public Const FtpLeftSide As String = "Frame To Panel Left Side Offset"
        Public Const FtpHead As String = "Frame To Panel Head Offset"
        Public Const FtpSill As String = "Frame To Panel Sill Offset"

        Public Const TrackLength As String = "Overall Track Length"
        Public Const Operation As String = "Panel Operation"
        Public Const ProductType As String = "Product Type"

        Public Const PocketLocation As String = "Pocket Location"
        Public Const PocketLength As String = "Pocket Length"
        Public Const PocketFill As String = "Pocket Fill Style"

        Public Const GlassRight As String = "Glass Right Side Offset"
        Public Const GlassLeft As String = "Glass Left Side Offset"
        Public Const GlassHead As String = "Glass Head Offset"
        Public Const GlassSill As String = "Glass Sill Offset"

        Public Const DloRight As String = "Daylight Opening Right Side Offset"
        Public Const DloLeft As String = "Daylight Opening Left Side Offset"
        Public Const DloHead As String = "Daylight Opening Head Offset"
        Public Const DloSill As String = "Daylight Opening Sill Offset"

        Public Const PanelPositionOffsetName As String = "Panel Position Offset"
        Public Const MeetingPanelOffset As String = "Meeting Panel Offset"
        Public Const PanelWidth As String = "Panel Width"
        Public Const PanelWidthCalculationType As String = "Panel Calculation Type"
        Public Const OperationStyle As String = "Operation Style"

        Public Const PanelParameterNameFormat As String = "Panel {0} {1}"
    End Class

    ''' <summary>
    ''' Characters of the operation string, one per panel. Draw produces shapes only for Right, Left
    ''' and Both, and Fixed or any other character gives none. Split must match the '|' literal
    ''' tested in PanelInfo.
    ''' </summary>
    Private Class OperationConst
        Public Const Right As Char = "R"c
        Public Const Left As Char = "L"c
        Public Const Fixed As Char = "O"c
        Public Const Both As Char = "B"c
        Public Const Split As Char = "|"c
        Public Const Operating As Char = "X"c
    End Class

#Region "Structures"
    ''' <summary>
    ''' Four insets of a rectangle. Top is filled from head offsets and Bottom from sill offsets,
    ''' and the drawing code adds Bottom to StartY, so Y grows from sill to head.
    ''' </summary>
    Private Class GenericOffsets
        Public RightSide As Single = NotSetSingle
        Public LeftSide As Single = NotSetSingle
        Public Top As Single = NotSetSingle
        Public Bottom As Single = NotSetSingle

        Public ReadOnly Property TotalVertical() As Single
            Get
                Return Me.Top + Me.Bottom
            End Get
        End Property

        Public ReadOnly Property TotalHorizontal() As Single
            Get
                Return Me.RightSide + Me.LeftSide
            End Get
        End Property

        ''' <summary>
        ''' True only when all four sides have been assigned, that is, each is above NotSetSingle.
        ''' </summary>
        Public ReadOnly Property Valid() As Boolean
            Get
                If Not (Me.RightSide > NotSetSingle) OrElse Not (LeftSide > NotSetSingle) OrElse Not (Top > NotSetSingle) OrElse Not (Bottom > NotSetSingle) Then Return False
                Return True
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Per-panel geometry read from the numbered parameters. Glass and daylight opening offsets are
    ''' read with Item, while width and position offset are read through TryGetValue with 0 as the
    ''' default.
    ''' </summary>
    Private Class PanelInfo
        Private m_oGlassOffsets As New GenericOffsets
        Private m_DloOffsets As New GenericOffsets
        Private m_fPositionOffset As Single = 0.0F
        Private m_fWidth As Single = 0.0F
        Private m_bMeetingPanel As Boolean = False

        Public ReadOnly Property GlassOffsets() As GenericOffsets
            Get
                Return m_oGlassOffsets
            End Get
        End Property

        Public ReadOnly Property DloOffsets() As GenericOffsets
            Get
                Return Me.m_DloOffsets
            End Get
        End Property

        ''' <summary>
        ''' Gap added before this panel's left edge. It is measured from the outer right edge of the
        ''' previous panel, or from the frame-to-panel opening for the first panel, and a negative
        ''' value makes panels overlap.
        ''' </summary>
        Public Property PanelToPanelOffset() As Single
            Get
                Return Me.m_fPositionOffset
            End Get
            Set(ByVal value As Single)
                Me.m_fPositionOffset = value
            End Set
        End Property

        Public Property Width() As Single
            Get
                Return m_fWidth
            End Get
            Set(ByVal value As Single)
                m_fWidth = value
            End Set
        End Property

        ''' <summary>
        ''' True when the operation string has '|' at this panel's own index, marking a meeting
        ''' point just before this panel's character.
        ''' </summary>
        Public ReadOnly Property MeetingPanel() As Boolean
            Get
                Return m_bMeetingPanel
            End Get
        End Property

        Public Sub New(ByVal params As ParametricItemList, ByVal panelNumber As Integer, ByVal operation As String)
            Me.GlassOffsets.RightSide = params.Item(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.GlassRight)).f
            Me.GlassOffsets.LeftSide = params.Item(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.GlassLeft)).f
            Me.GlassOffsets.Top = params.Item(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.GlassHead)).f
            Me.GlassOffsets.Bottom = params.Item(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.GlassSill)).f

            Me.DloOffsets.RightSide = params.Item(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.DloRight)).f
            Me.DloOffsets.LeftSide = params.Item(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.DloLeft)).f
            Me.DloOffsets.Top = params.Item(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.DloHead)).f
            Me.DloOffsets.Bottom = params.Item(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.DloSill)).f

            ' TryGetValue returns an Object, so the result is converted to Single. A missing width
            ' gives a zero-width panel that does not advance the next panel's position.
            Me.PanelToPanelOffset = Convert.ToSingle(params.TryGetValue(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.PanelPositionOffsetName), 0.0F))
            Me.Width = Convert.ToSingle(params.TryGetValue(String.Format(ParamNames.PanelParameterNameFormat, panelNumber, ParamNames.PanelWidth), 0.0F))

            ' The length check keeps the index inside the string, so a shorter or empty operation
            ' leaves MeetingPanel False. The test uses the raw index panelNumber - 1 with no shift
            ' for earlier '|' characters. Example: for 4 panels and "RO|OL", index 2 is '|', so
            ' panel 3 is the meeting panel.
            If (operation.Length >= panelNumber) Then Me.m_bMeetingPanel = (operation(panelNumber - 1) = "|"c)

        End Sub
    End Class

    ''' <summary>
    ''' List of PanelInfo in panel order, with the panel count taken from the Number of Panels
    ''' parameter.
    ''' </summary>
    Private Class PanelInfoList
        Inherits List(Of PanelInfo)
        Private m_fMeetingPanelOffset As Single = NotSetSingle

        Public Sub New(ByVal params As ParametricItemList, ByVal operation As String)
            Me.m_fMeetingPanelOffset = Convert.ToSingle(params.TryGetValue(ParamNames.MeetingPanelOffset, 0))
            ' The count is stored as a Single and rounded by Convert.ToInt32. A zero or negative
            ' count leaves the list empty because the loop body never runs.
            Dim iCount As Integer = Convert.ToInt32(params.Item(ParamNames.NumberOfPanels).f)

            Dim oTempPanelInfo As PanelInfo = Nothing
            For iPanelNumber As Integer = 1 To iCount
                Me.Add(New PanelInfo(params, iPanelNumber, operation))
            Next iPanelNumber
        End Sub

        ''' <summary>
        ''' True if at least one panel is a meeting panel. OperationIsValid uses it to allow exactly
        ''' one extra character in the operation string.
        ''' </summary>
        Public ReadOnly Property HasSplit As Boolean
            Get
                Return Me.Where(Function(pp As PanelInfo) pp.MeetingPanel).Count > 0
            End Get
        End Property
    End Class

#End Region

#Region "Enumerations"
    ''' <summary>
    ''' NotSet marks a location not read yet, and None means no pocket.
    ''' </summary>
    Private Enum PocketLocations
        NotSet
        None
        Right
        Left
        Both
    End Enum

    ''' <summary>
    ''' NotSet marks a value not read yet. The parameter itself defaults to None.
    ''' </summary>
    Private Enum WidthCalculationTypes
        NotSet
        None
        EqualGlass
        EqualPanel
    End Enum

    ''' <summary>
    ''' Arrow draws filled arrows centred in the daylight opening and Casement draws V lines.
    ''' DrawOperation.Draw treats NotSet the same as Casement.
    ''' </summary>
    Private Enum OperationStyles
        NotSet
        Arrow
        Casement
    End Enum
#End Region

#Region "Rectangle Tools"
    ''' <summary>
    ''' Mutable rectangle with its origin at StartX, StartY. DrawMeLayers reuses one instance and
    ''' insets it step by step.
    ''' </summary>
    Private Class Rectangle
        Public StartX As Single
        Public StartY As Single
        Public Width As Single
        Public Height As Single

        Public ReadOnly Property EndX() As Single
            Get
                Return Me.StartX + Me.Width
            End Get
        End Property

        Public ReadOnly Property EndY() As Single
            Get
                Return Me.StartY + Me.Height
            End Get
        End Property

        Public Sub New()

        End Sub

        Public Sub New(ByVal startX As Single, ByVal startY As Single, ByVal width As Single, ByVal height As Single)
            Me.StartX = startX
            Me.StartY = startY
            Me.Width = width
            Me.Height = height
        End Sub

        ''' <summary>
        ''' Returns the four sides as a closed loop: up the left side, across at startY + height,
        ''' down the right side and back along startY, so each segment ends where the next one
        ''' starts.
        ''' </summary>
        Public Shared Function GetSegments(ByVal startX As Single, ByVal startY As Single, ByVal width As Single, ByVal height As Single) As ICollection

            Dim segments As New SegmentList(4)
            segments.AddLineSegment(startX, startY, startX, startY + height)
            segments.AddLineSegment(startX, startY + height, startX + width, startY + height)
            segments.AddLineSegment(startX + width, startY + height, startX + width, startY)
            segments.AddLineSegment(startX + width, startY, startX, startY)

            Return segments
        End Function
        ''' <summary>
        ''' Same loop as the shared overload, taken from this rectangle's current fields.
        ''' </summary>
        Public Function GetSegments() As ICollection
            Dim segments As New SegmentList(4)
            segments.AddLineSegment(StartX, StartY, StartX, StartY + Height)
            segments.AddLineSegment(StartX, StartY + Height, StartX + Width, StartY + Height)
            segments.AddLineSegment(StartX + Width, StartY + Height, StartX + Width, StartY)
            segments.AddLineSegment(StartX + Width, StartY, StartX, StartY)

            Return segments

        End Function

        ''' <summary>
        ''' Copies the rectangle into the glass size and appends its outline. The caller clears
        ''' GlassSegments first, or outlines from earlier draws would accumulate.
        ''' </summary>
        Public Sub SyncToGlass(ByVal glass As Glass)
            glass.StartX = Me.StartX
            glass.StartY = Me.StartY
            glass.Width = Me.Width
            glass.Height = Me.Height

            For Each segment As LineSegment In Me.GetSegments
                glass.GlassSegments.AddLineSegment(segment)
            Next

        End Sub

        ''' <summary>
        ''' Same as SyncToGlass, but fills the glass's daylight-opening fields and DOSegments, which
        ''' the caller also clears first.
        ''' </summary>
        Public Sub SyncToGlassDlo(ByVal glass As Glass)
            glass.DOStartX = Me.StartX
            glass.DOStartY = Me.StartY
            glass.DOWidth = Me.Width
            glass.DOHeight = Me.Height


            For Each segment As LineSegment In Me.GetSegments
                glass.DOSegments.AddLineSegment(segment)
            Next
        End Sub
    End Class
#End Region

#Region "Operations"
    ''' <summary>
    ''' Builds the operation symbol for one rectangle. It keeps a reference to the rectangle, not a
    ''' copy, and reads it lazily, so the shapes must be drawn before that rectangle changes.
    ''' </summary>
    Private Class DrawOperation
        Private m_oBaseRectangle As Rectangle
        Private m_fArrowWidth As Single = NotSetSingle
        Private m_fArrowHeight As Single = NotSetSingle
        Private m_fArrowStartX As Single = NotSetSingle
        Private m_fArrowStartY As Single = NotSetSingle


        Public Sub New(ByVal sourceRect As Rectangle)
            m_oBaseRectangle = sourceRect
            InitalizeRegion()
        End Sub

        ''' <summary>
        ''' Creates an opaque region for an arrow and resets the cached arrow size and position, so
        ''' they are recomputed from the base rectangle on next use. The constructor calls it only
        ''' for that reset and drops the region.
        ''' </summary>
        Private Function InitalizeRegion() As DrawRegion
            Dim region As New DrawRegion(PrimeFill.Opaque)
            region.KeepColorWhenSelected = True
            Me.m_fArrowHeight = NotSetSingle
            Me.m_fArrowWidth = NotSetSingle
            Me.m_fArrowStartX = NotSetSingle
            Me.m_fArrowStartY = NotSetSingle
            Return region
        End Function

        ''' <summary>
        ''' Seven-line outline starting at (ArrowStartX, ArrowStartY - W/6), where W is ArrowWidth.
        ''' The shaft runs to 2W/3 with half-thickness W/6, and the head widens to W/3 each side and
        ''' meets at the tip ArrowStartX + W. Example: W = 9 gives shaft half-thickness 1.5, head
        ''' half-height 3 and the tip 9 right of the start.
        ''' </summary>
        Private Function RightArrow() As IList(Of IDrawItems)

            Dim arrow As DrawRegion
            arrow = InitalizeRegion()
            arrow.AddLine(Me.ArrowStartX, Me.ArrowStartY - Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX, Me.ArrowStartY + Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX, Me.ArrowStartY + Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 3.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 3.0!,
                       Me.ArrowStartX + Me.ArrowWidth, Me.ArrowStartY)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth, Me.ArrowStartY,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 3.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 3.0!,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX, Me.ArrowStartY - Me.ArrowWidth / 6.0!)
            Dim arrowList As New List(Of IDrawItems)
            arrowList.Add(arrow)
            Return arrowList
        End Function

        ''' <summary>
        ''' Mirror of RightArrow. The tip is at ArrowStartX, the head reaches back to W/3 with
        ''' half-height W/3, and the shaft, with half-thickness W/6, ends at ArrowStartX + W.
        ''' </summary>
        Private Function LeftArrow() As IList(Of IDrawItems)
            Dim arrow As DrawRegion

            arrow = InitalizeRegion()
            arrow.AddLine(Me.ArrowStartX, Me.ArrowStartY,
                       Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 3.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 3.0!,
                       Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth, Me.ArrowStartY + Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth, Me.ArrowStartY + Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth, Me.ArrowStartY - Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth, Me.ArrowStartY - Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 3.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 3.0!,
                       Me.ArrowStartX, Me.ArrowStartY)

            Dim arrowList As New List(Of IDrawItems)
            arrowList.Add(arrow)
            Return arrowList
        End Function

        ''' <summary>
        ''' Puts a head at each end in one region: the left tip at ArrowStartX with its base at W/3,
        ''' and the right head from 2W/3 to the tip at ArrowStartX + W. Here w is half the arrow
        ''' width, used for the vertical stroke at the middle.
        ''' </summary>
        Private Function BothArrow() As IList(Of IDrawItems)
            Dim arrow As DrawRegion

            arrow = InitalizeRegion()

            Dim w As Single = Me.ArrowWidth / 2.0!
            arrow.AddLine(Me.ArrowStartX, Me.ArrowStartY,
                       Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 3.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 3.0!,
                       Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + w / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + w, Me.ArrowStartY + Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + w, Me.ArrowStartY - Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + w, Me.ArrowStartY - Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 3.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 3.0!,
                       Me.ArrowStartX, Me.ArrowStartY)

            arrow.AddLine(Me.ArrowStartX + w, Me.ArrowStartY - Me.ArrowWidth / 6.0!,
                    Me.ArrowStartX + w, Me.ArrowStartY + Me.ArrowWidth / 6.0!)

            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth / 1.25!, Me.ArrowStartY + Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth / 2.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 3.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY + Me.ArrowWidth / 3.0!,
                       Me.ArrowStartX + Me.ArrowWidth, Me.ArrowStartY)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth, Me.ArrowStartY,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 3.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 3.0!,
                       Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!)
            arrow.AddLine(Me.ArrowStartX + Me.ArrowWidth * 2.0! / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!,
                       Me.ArrowStartX + Me.ArrowWidth / 3.0!, Me.ArrowStartY - Me.ArrowWidth / 6.0!)
            Dim arrowList As New List(Of IDrawItems)
            arrowList.Add(arrow)
            Return arrowList
        End Function

        ''' <summary>
        ''' Two white lines run from the left corners to the middle of the right edge, forming a V
        ''' whose point is on the right side.
        ''' </summary>
        Private Function CasementRight() As IList(Of IDrawItems)
            Dim pts As New List(Of Point)(3)

            pts.Add(New Point(Me.m_oBaseRectangle.StartX, Me.m_oBaseRectangle.StartY))
            pts.Add(New Point(Me.m_oBaseRectangle.EndX, Me.m_oBaseRectangle.StartY + Me.m_oBaseRectangle.Height / 2.0!))
            pts.Add(New Point(Me.m_oBaseRectangle.StartX, Me.m_oBaseRectangle.EndY))

            Dim lines As New List(Of IDrawItems)(2)
            lines.Add(New DrawLine(pts(0).X, pts(0).Y, pts(1).X, pts(1).Y, 0.0!, System.Drawing.Color.White, 1))
            lines.Add(New DrawLine(pts(1).X, pts(1).Y, pts(2).X, pts(2).Y, 0.0!, System.Drawing.Color.White, 1))
            Return lines
        End Function

        ''' <summary>
        ''' Mirror of CasementRight, with the lines running from the right corners to the middle of
        ''' the left edge.
        ''' </summary>
        Private Function CasementLeft() As IList(Of IDrawItems)
            Dim pts As New List(Of Point)(3)

            pts.Add(New Point(Me.m_oBaseRectangle.EndX, Me.m_oBaseRectangle.StartY))
            pts.Add(New Point(Me.m_oBaseRectangle.StartX, Me.m_oBaseRectangle.StartY + Me.m_oBaseRectangle.Height / 2.0!))
            pts.Add(New Point(Me.m_oBaseRectangle.EndX, Me.m_oBaseRectangle.EndY))

            Dim lines As New List(Of IDrawItems)(2)
            lines.Add(New DrawLine(pts(0).X, pts(0).Y, pts(1).X, pts(1).Y, 0.0!, System.Drawing.Color.White, 1))
            lines.Add(New DrawLine(pts(1).X, pts(1).Y, pts(2).X, pts(2).Y, 0.0!, System.Drawing.Color.White, 1))
            Return lines

        End Function

        ''' <summary>
        ''' Both V shapes together, four lines in all.
        ''' </summary>
        Private Function CasementBoth() As IList(Of IDrawItems)
            Dim lines As New List(Of IDrawItems)(4)
            lines.AddRange(Me.CasementRight)
            lines.AddRange(Me.CasementLeft)
            Return lines
        End Function

        ''' <summary>
        ''' Maps one operation character to shapes. IIf evaluates both branches, so both the arrow
        ''' and the casement shapes are built and one is kept. Any style other than Arrow, NotSet
        ''' included, takes the casement branch. Fixed and unlisted characters return Nothing, which
        ''' the caller treats as no layer.
        ''' </summary>
        Public Function Draw(ByVal operation As Char, ByVal style As OperationStyles) As IList(Of IDrawItems)
            Dim shapes As IList(Of IDrawItems) = Nothing
            Select Case operation
                Case OperationConst.Fixed
                Case OperationConst.Right
                    shapes = CType(IIf(style = OperationStyles.Arrow, Me.RightArrow, Me.CasementRight), List(Of IDrawItems))
                Case OperationConst.Left
                    shapes = CType(IIf(style = OperationStyles.Arrow, Me.LeftArrow, Me.CasementLeft), List(Of IDrawItems))
                Case OperationConst.Both
                    shapes = CType(IIf(style = OperationStyles.Arrow, Me.BothArrow, Me.CasementBoth), List(Of IDrawItems))
            End Select
            Return shapes
        End Function

        ''' <summary>
        ''' Computed on the first read after a reset.
        ''' </summary>
        Private ReadOnly Property ArrowWidth() As Single
            Get
                If (m_fArrowWidth = NotSetSingle) Then UpdateArrowSize()
                Return m_fArrowWidth
            End Get
        End Property

        Private ReadOnly Property ArrowHeight() As Single
            Get
                If (m_fArrowHeight = NotSetSingle) Then UpdateArrowSize()
                Return m_fArrowHeight
            End Get
        End Property

        ''' <summary>
        ''' Centres the arrow horizontally. Example: a base rectangle at X 10 and 30 wide gives an
        ''' arrow width of 10 and a start of 10 + (30 - 10) / 2 = 20.
        ''' </summary>
        Private ReadOnly Property ArrowStartX() As Single
            Get
                If (m_fArrowStartX = NotSetSingle) Then m_fArrowStartX = Me.m_oBaseRectangle.StartX + (Me.m_oBaseRectangle.Width - Me.ArrowWidth) / 2.0!
                Return m_fArrowStartX
            End Get
        End Property

        Private ReadOnly Property ArrowStartY() As Single
            Get
                ' The arrows are drawn symmetrically about this vertical centre of the rectangle.
                If (m_fArrowStartY = NotSetSingle) Then m_fArrowStartY = Me.m_oBaseRectangle.StartY + Me.m_oBaseRectangle.Height / 2.0!
                Return m_fArrowStartY
            End Get
        End Property

        ''' <summary>
        ''' Makes the arrow a third of the rectangle width, with a height two thirds of that width.
        ''' If that height reaches a third of the rectangle height, the height is capped there and
        ''' the width kept at 3:2. Example: a 30 × 12 rectangle gives width 10 and height 6.67,
        ''' which is at least 4, so the height becomes 4 and the width 6. The arrow shapes span ±W/3
        ''' vertically, which is exactly this height.
        ''' </summary>
        Private Sub UpdateArrowSize()
            Me.m_fArrowWidth = Me.m_oBaseRectangle.Width * (1.0! / 3.0!)
            Me.m_fArrowHeight = Me.m_fArrowWidth * 2.0! / 3.0!
            ' The field was set just above, so this getter returns it without calling back into
            ' this method.
            If Me.ArrowHeight >= Me.m_oBaseRectangle.Height * (1.0! / 3.0!) Then
                Me.m_fArrowHeight = Me.m_oBaseRectangle.Height * (1.0! / 3.0!)
                Me.m_fArrowWidth = Me.m_fArrowHeight * 3.0! / 2.0!
            End If
        End Sub
    End Class
#End Region


    ''' <summary>
    ''' Adds the door's layers to oALLayers in order: outside frame, pockets, frame-to-panel
    ''' opening, then for each panel its outline, glass, daylight opening and operation. The layers
    ''' reach the caller through oALLayers, and the returned ArrayList is new and empty.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim panel As New Rectangle
        Dim bGlassIsEmpty As Boolean = True

        ' With no list yet, one Glass is created per panel. When the existing count matches
        ' the panel count, its entries are reused in order and refilled; otherwise the list is
        ' replaced and a new Glass is appended for each panel.
        If glass Is Nothing Then
            glass = New GlassList
        Else
            bGlassIsEmpty = glass.Count <> Me.PanelInfos.Count
            If bGlassIsEmpty Then glass = New GlassList
        End If

        'Draw Overall Frame
        Dim lc As New LayerContainer(LayerNames.OutsideFrame)
        ' The outside frame spans the whole track, including any pockets. Passing Nothing gives
        ' the zero PrimeFill value.
        lc.AddPrime(Me.DrawRectangleRegen(Nothing, Me.StartX, Me.StartY, Me.TrackLength, Me.FrameHeight))
        oALLayers.Add(lc)

        'Draw Pockets
        Dim pocket1 As Rectangle
        Dim pocket2 As Rectangle
        ' And evaluates both sides. A NotSet location passes the first test but matches no case
        ' below, so its layer gets no primes.
        If Me.PocketLocation <> PocketLocations.None And Me.PocketLength > 0 Then
            lc = New LayerContainer(LayerNames.Pockets)

            ' pocket2 ends at the right end of the track and pocket1 starts at StartX. Both are
            ' built, and the location picks which ones to draw.
            pocket2 = New Rectangle(Me.StartX + Me.TrackLength - Me.PocketLength, Me.StartY, Me.PocketLength, Me.FrameHeight)
            pocket1 = New Rectangle(Me.StartX, Me.StartY, Me.PocketLength, Me.FrameHeight)

            Select Case Me.PocketLocation
                Case PocketLocations.Right
                    lc.AddPrime(Me.DrawRectangleRegen(Me.PocketFillStyle, pocket2))
                Case PocketLocations.Left
                    lc.AddPrime(Me.DrawRectangleRegen(Me.PocketFillStyle, pocket1))
                Case PocketLocations.Both
                    lc.AddPrime(Me.DrawRectangleRegen(Me.PocketFillStyle, pocket2))
                    lc.AddPrime(Me.DrawRectangleRegen(Me.PocketFillStyle, pocket1))
            End Select
            oALLayers.SafeAdd(lc)
        End If

        ' Frame-to-panel opening: the frame insets applied to the door region, which starts at
        ' DoorStartX so that a left pocket is skipped. Example: StartX 0, a left pocket of 36,
        ' FrameWidth 72 and side offsets of 1 give StartX 37 and width 70.
        Dim ftp As New Rectangle
        ftp.StartX = Me.DoorStartX + Me.FrameToPanelOffsets.LeftSide
        ftp.StartY = Me.StartY + Me.FrameToPanelOffsets.Bottom
        ftp.Width = Me.FrameWidth - Me.FrameToPanelOffsets.TotalHorizontal
        ftp.Height = Me.FrameHeight - Me.FrameToPanelOffsets.TotalVertical

        lc = New LayerContainer(LayerNames.FrameToPanel)
        lc.AddPrime(Me.DrawRectangleRegen(Nothing, ftp))

        oALLayers.Add(lc)

        ' Running left edge. Each panel advances it to its own outer right edge.
        Dim fCurrentXPos As Single = ftp.StartX
        Dim iPanelNumber As Integer = 1

        Dim pi As PanelInfo
        Dim g As Glass
        Dim shapes As IList(Of IDrawItems)
        Dim oper As DrawOperation
        ' Number of meeting panels seen so far, used to skip over '|' characters when picking each
        ' panel's operation character.
        Dim meetingPanelCount As Integer = 0


        For Each pi In Me.PanelInfos
            ' When the old list was kept, glass(iPanelNumber - 1) is the existing entry for this
            ' panel. Otherwise a new Glass is appended first so that the index exists.
            If bGlassIsEmpty Then glass.Add(New Glass)
            g = glass(iPanelNumber - 1)

            ' Clearing before SyncToGlass and SyncToGlassDlo stops outlines from earlier draws
            ' piling up on a reused Glass.
            g.oPC.ClearPrimes()
            g.GlassSegments.Clear()
            g.DOSegments.Clear()
            g.GlassShape = WindowTypes.Rectangle

            ' All four fields are reset here, so insets applied for the previous panel do not
            ' carry over.
            panel.StartX = fCurrentXPos + pi.PanelToPanelOffset
            panel.StartY = ftp.StartY
            panel.Width = pi.Width
            panel.Height = ftp.Height

            ' Taken before the glass inset, so the next panel is placed from this panel's outer
            ' edge. Example: an opening at 37, widths of 36 and offsets of 0 then -1 place the
            ' panels at 37..73 and 72..108.
            fCurrentXPos = panel.EndX

            lc = New LayerContainer(String.Format(LayerNames.PanelFormat, iPanelNumber.ToString))
            lc.AddPrime(Me.DrawRectangleRegen(Nothing, panel))
            oALLayers.Add(lc)

            'Draw Glass
            panel.StartX += pi.GlassOffsets.LeftSide
            panel.StartY += pi.GlassOffsets.Bottom
            panel.Width -= pi.GlassOffsets.TotalHorizontal
            panel.Height -= pi.GlassOffsets.TotalVertical
            ' panel now holds the glass rectangle, inset from the panel outline by the glass
            ' offsets, and is copied into g.
            panel.SyncToGlass(g)

            lc = New LayerContainer(String.Format(LayerNames.PanelGlassFormat, iPanelNumber.ToString))
            lc.AddPrime(Me.DrawRectangleRegen(Nothing, panel))
            oALLayers.Add(lc)

            'Draw DLO
            panel.StartX += pi.DloOffsets.LeftSide
            panel.StartY += pi.DloOffsets.Bottom
            panel.Width -= pi.DloOffsets.TotalHorizontal
            panel.Height -= pi.DloOffsets.TotalVertical
            ' The daylight opening is inset from the glass rectangle, not from the panel outline,
            ' because panel already holds the glass size.
            panel.SyncToGlassDlo(g)

            lc = New LayerContainer(String.Format(LayerNames.PanelDloFormat, iPanelNumber.ToString))
            ' Only the daylight opening passes an explicit fill value; the other rectangles pass
            ' Nothing.
            lc.AddPrime(Me.DrawRectangleRegen(CType(2, PrimeFill), panel))
            oALLayers.Add(lc)

            'Draw Operation
            If Me.OperationIsValid Then
                ' Symbols are drawn only when OperationIsValid holds. The count is incremented
                ' before the lookup, so the meeting panel skips the '|' in front of it. Example:
                ' with 4 panels and "RO|OL", panel 3 reads index 3 ('O') and panel 4 reads index 4
                ' ('L').
                If pi.MeetingPanel Then meetingPanelCount += 1
                ' oper holds panel by reference, so Draw runs here, before the rectangle is reset
                ' for the next panel.
                oper = New DrawOperation(panel)
                shapes = oper.Draw(Me.Operation.Chars(iPanelNumber - 1 + meetingPanelCount), Me.OperationStyle)


                'If we found a primitive, put it on the screen!
                If shapes IsNot Nothing Then

                    lc = New LayerContainer(String.Format(LayerNames.PanelOperationFormat, iPanelNumber.ToString))
                    For Each s As Object In shapes
                        lc.AddPrime(s)
                    Next
                    oALLayers.Add(lc)
                End If
            End If
            iPanelNumber += 1
        Next pi

        Return New ArrayList
    End Function

    ''' <summary>
    ''' The operation string must be as long as the panel count, plus one when HasSplit, so one
    ''' extra character is allowed however many panels are meeting panels. An empty operation fails
    ''' whenever there are panels, and then no symbols are drawn.
    ''' </summary>
    Private Function OperationIsValid() As Boolean
        Dim iCount As Integer = Me.PanelInfos.Count
        If Me.PanelInfos.HasSplit Then iCount += 1
        Return Me.Operation.Length = iCount
    End Function

#Region "Props Based Members"

    ''' <summary>
    ''' Required parameter, read once. Later reads use the cached value.
    ''' </summary>
    Private ReadOnly Property StartX() As Single
        Get
            If m_fStartX = NotSetSingle Then m_fStartX = Me.m_AL.Item(ParamNames.StartX).f
            Return m_fStartX
        End Get
    End Property

    ''' <summary>
    ''' StartX, shifted right by PocketLength when a pocket is at the left or at both ends.
    ''' </summary>
    Private ReadOnly Property DoorStartX() As Single
        Get
            If m_fDoorStartX = NotSetSingle Then
                m_fDoorStartX = Me.StartX
                Select Case Me.PocketLocation
                    Case PocketLocations.Left, PocketLocations.Both
                        m_fDoorStartX += Me.PocketLength
                End Select
            End If
            Return m_fDoorStartX
        End Get
    End Property


    Private ReadOnly Property StartY() As Single
        Get
            If Me.m_fStartY = NotSetSingle Then m_fStartY = Me.m_AL.Item(ParamNames.StartY).f
            Return m_fStartY
        End Get
    End Property

    Private ReadOnly Property FrameWidth() As Single
        Get
            If Me.m_fFrameWidth = NotSetSingle Then Me.m_fFrameWidth = Me.m_AL.Item(ParamNames.FrameWidth).f
            Return m_fFrameWidth
        End Get
    End Property

    Private ReadOnly Property FrameHeight() As Single
        Get
            If Me.m_fFrameHeight = NotSetSingle Then Me.m_fFrameHeight = Me.m_AL.Item(ParamNames.FrameHeight).f
            Return m_fFrameHeight
        End Get
    End Property

    ''' <summary>
    ''' Frame-to-panel insets from four parameters, with head as Top and sill as Bottom. Built once.
    ''' </summary>
    Private ReadOnly Property FrameToPanelOffsets() As GenericOffsets
        Get
            If Me.m_oFrameOffsets Is Nothing Then
                Me.m_oFrameOffsets = New GenericOffsets
                Me.m_oFrameOffsets.RightSide = Me.m_AL.Item(ParamNames.FtpRightSide).f
                Me.m_oFrameOffsets.LeftSide = Me.m_AL.Item(ParamNames.FtpLeftSide).f
                Me.m_oFrameOffsets.Top = Me.m_AL.Item(ParamNames.FtpHead).f
                Me.m_oFrameOffsets.Bottom = Me.m_AL.Item(ParamNames.FtpSill).f
            End If
            Return Me.m_oFrameOffsets
        End Get
    End Property

    ''' <summary>
    ''' Built on first use from m_AL and Operation, so the meeting panels reflect the operation
    ''' string as read at that time.
    ''' </summary>
    Private ReadOnly Property PanelInfos() As PanelInfoList
        Get
            If Me.m_lPanelOffsets Is Nothing Then Me.m_lPanelOffsets = New PanelInfoList(Me.m_AL, Me.Operation)
            Return Me.m_lPanelOffsets
        End Get
    End Property

    ''' <summary>
    ''' The default depends on the product type: CasementEntry gives Casement and anything else
    ''' gives Arrow, and the Operation Style parameter overrides it. If parsing fails, TryParse
    ''' leaves NotSet, so the lookup repeats on the next read.
    ''' </summary>
    Private ReadOnly Property OperationStyle() As OperationStyles
        Get
            If Me.m_eOperationStyle = OperationStyles.NotSet Then
                Dim s As String = IIf(Me.ProductType = ProductTypes.CasementEntry, OperationStyles.Casement.ToString, OperationStyles.Arrow.ToString).ToString
                [Enum].TryParse(Of OperationStyles)(Convert.ToString(m_AL.TryGetValue(ParamNames.OperationStyle, s)), Me.m_eOperationStyle)

            End If
            Return Me.m_eOperationStyle
        End Get
    End Property

    ''' <summary>
    ''' Defaults to FrameWidth, so without the parameter the outside frame spans just the frame
    ''' width.
    ''' </summary>
    Private ReadOnly Property TrackLength() As Single
        Get
            If Me.m_fTrackLength = NotSetSingle Then Me.m_fTrackLength = Convert.ToSingle(Me.m_AL.TryGetValue(ParamNames.TrackLength, Me.FrameWidth))
            Return Me.m_fTrackLength
        End Get
    End Property

    ''' <summary>
    ''' A missing parameter gives an empty string. That string is cached, because only Nothing
    ''' triggers the lookup.
    ''' </summary>
    Private ReadOnly Property Operation() As String
        Get
            If Me.m_sOperation Is Nothing Then
                Me.m_sOperation = Convert.ToString(Me.m_AL.TryGetValue(ParamNames.Operation, String.Empty))
            End If
            Return Me.m_sOperation
        End Get
    End Property

    ''' <summary>
    ''' Read once, whether or not the text parses. On failure TryParse leaves the enum's zero value.
    ''' </summary>
    Private ReadOnly Property ProductType() As ProductTypes
        Get
            If Not Me.m_bProductTypeSet Then
                [Enum].TryParse(Of ProductTypes)(Convert.ToString(Me.m_AL.TryGetValue(ParamNames.ProductType, ProductTypes.NotSet)), Me.m_eProductType)
                Me.m_bProductTypeSet = True
            End If
            Return Me.m_eProductType
        End Get
    End Property

    ''' <summary>
    ''' Defaults to None. A value that does not parse leaves NotSet, so the lookup runs again on the
    ''' next read.
    ''' </summary>
    Private ReadOnly Property PocketLocation() As PocketLocations
        Get
            If Me.m_ePocketLocation = PocketLocations.NotSet Then
                [Enum].TryParse(Of PocketLocations)(Convert.ToString(Me.m_AL.TryGetValue(ParamNames.PocketLocation, PocketLocations.None)), Me.m_ePocketLocation)
            End If
            Return Me.m_ePocketLocation
        End Get
    End Property

    ''' <summary>
    ''' Defaults to Translucent. The flag keeps it from being read again, even when parsing fails.
    ''' </summary>
    Private ReadOnly Property PocketFillStyle() As PrimeFill
        Get
            If Not Me.m_bPocketFillStyleSet Then
                [Enum].TryParse(Of PrimeFill)(Convert.ToString(Me.m_AL.TryGetValue(ParamNames.PocketFill, PrimeFill.Translucent)), Me.m_ePocketFillStyle)
                Me.m_bPocketFillStyleSet = True
            End If
            Return Me.m_ePocketFillStyle
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 0, which makes DrawMeLayers skip the pockets and leaves DoorStartX at StartX.
    ''' </summary>
    Private ReadOnly Property PocketLength() As Single
        Get
            If Me.m_fPocketLength = NotSetSingle Then Me.m_fPocketLength = Convert.ToSingle(Me.m_AL.TryGetValue(ParamNames.PocketLength, 0.0F))
            Return Me.m_fPocketLength
        End Get
    End Property

    ''' <summary>
    ''' Defaults to None. A value that does not parse leaves NotSet and is read again next time.
    ''' </summary>
    Private ReadOnly Property CalculationType() As WidthCalculationTypes
        Get
            If Me.m_eCalculationType = WidthCalculationTypes.NotSet Then
                [Enum].TryParse(Of WidthCalculationTypes)(Convert.ToString(Me.m_AL.TryGetValue(ParamNames.PanelWidthCalculationType, WidthCalculationTypes.None)), Me.m_eCalculationType)
            End If
            Return Me.m_eCalculationType
        End Get
    End Property
#End Region

#Region "Rectangle Functions"
    ''' <summary>
    ''' Closed four-line region in the same order as Rectangle.GetSegments, filled with fillType.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal fillType As PrimeFill, ByVal startX As Single, ByVal startY As Single, ByVal width As Single, ByVal height As Single) As DrawRegion
        Dim rect As New DrawRegion(fillType)
        rect.AddLine(startX, startY, startX, startY + height)
        rect.AddLine(startX, startY + height, startX + width, startY + height)
        rect.AddLine(startX + width, startY + height, startX + width, startY)
        rect.AddLine(startX + width, startY, startX, startY)
        Return rect
    End Function

    ''' <summary>
    ''' Overload that draws from a Rectangle's current fields.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal fillType As PrimeFill, ByVal sourceRectangle As Rectangle) As DrawRegion
        Return Me.DrawRectangleRegen(fillType, sourceRectangle.StartX, sourceRectangle.StartY, sourceRectangle.Width, sourceRectangle.Height)
    End Function
#End Region

End Class
