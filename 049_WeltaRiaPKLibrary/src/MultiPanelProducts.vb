Imports System.Collections.Generic
Imports WeltaRia.Interface
Imports System.Linq
Imports ZALDETIA.CommonLibrary
Imports DorroTo

''' <summary>
''' The constant values are the parameter names themselves, spaces and capitals included.
''' Changing a value changes which stored parameter any code using the constant will match.
''' </summary>
Public Class ParameterNameConst
    Public Const StartX As String = "StartX"
    Public Const StartY As String = "StartY"
    Public Const FrameWidth As String = "Frame Width"
    Public Const FrameHeight As String = "Frame Height"
    Public Const Facing As String = "Facing"
    Public Const FrameShortSide As String = "Frame Short Side"
    Public Const FrameHeadLength As String = "Frame Head Length"
    Public Const FramePitchOffset As String = "Frame Pitch Offset"
    Public Const FrameRadius As String = "Frame Radius"
    Public Const RadiusPointOffset As String = "Radius Point Offset"

    Public Const FrameXAxis As String = "Frame X-Axis"
    Public Const FrameYAxis As String = "Frame Y-Axis"

    Public Const FrameMinorRadius As String = "Frame Minor Radius"
    Public Const FrameMajorRadius As String = "Frame Major Radius"

End Class

Public Class MultiPanelConsts
    Public Class Parameters
        Public Const OperationName As String = "Panel Operation"
        Public Const NumberOfPanelsName As String = "Number of Panels"
        Public Const NumberOfTracksName As String = "Number of Tracks"
        Public Const FrameLSideOffsetName As String = "Frame To Panel Left Side Offset"
        Public Const FrameRSideOffsetName As String = "Frame To Panel Right Side Offset"
        Public Const FrameHeadOffsetName As String = "Frame To Panel Head Offset"
        Public Const FrameSillOffsetName As String = "Frame To Panel Sill Offset"
        ''' <summary>
        ''' Fill this with a side name: String.Format(FrameOffsetFormat, Head) gives "Frame To
        ''' Panel Head Offset", the same text as FrameHeadOffsetName, and LeftSide likewise
        ''' gives FrameLSideOffsetName.
        ''' </summary>
        Public Const FrameOffsetFormat As String = "Frame To Panel {0} Offset"
        Public Const GlassOffsetFormat As String = "Glass {0} Offset"
        Public Const DaylightOpeningOffsetFormat As String = "Daylight Opening {0} Offset"

        Public Const PanelWidthName As String = "Panel Width"
        Public Const ProductTypeName As String = "Product Type"
        Public Const PocketLocation As String = "Pocket Location"
        Public Const PocketLength As String = "Pocket Length"


        Public Const TrackLength As String = "Overall Track Length"
        Public Const PanelPositionOffsetName As String = "Panel Position Offset"
        Public Const MeetingPanelOffsetName As String = "Meeting Panel Offset"
        ''' <summary>
        ''' This format needs two arguments. String.Format with only one throws FormatException,
        ''' because {1} has nothing to fill it.
        ''' </summary>
        Public Const PanelParameterNameFormat As String = "Panel {0} {1}"
        Public Const PocketFill As String = "Pocket Fill Style"
        Public Const OperationStyle As String = "Operation Style"
        Public Const PanelWidthCalculationType As String = "Panel Calculation Type"
        ''' <summary>
        ''' These side names fill the {0} slot of the offset formats above.
        ''' </summary>
        Public Const RightSide As String = "Right Side"
        Public Const LeftSide As String = "Left Side"
        Public Const Head As String = "Head"
        Public Const Sill As String = "Sill"
    End Class

    Public Class Offsets

        ''' <summary>
        ''' These keys are the Parameters names with spaces removed. The two sets are not
        ''' interchangeable as lookup keys.
        ''' </summary>
        Public Const FrameToPanelLeftSideOffset As String = "FrameToPanelLeftSideOffset"
        Public Const FrameToPanelRightSideOffset As String = "FrameToPanelRightSideOffset"
        Public Const FrameToPanelHeadOffset As String = "FrameToPanelHeadOffset"
        Public Const FrameToPanelSillOffset As String = "FrameToPanelSillOffset"
        Public Const PanelPositionOffset As String = "PanelPositionOffset"
        Public Const MeetingPanelOffset As String = "MeetingPanelOffset"
    End Class
End Class

''' <summary>
''' This is a List(Of MullIntersection) with lookup by window identity. The constructors only
''' forward to List.
''' </summary>
Public Class MullIntersectionList
    Inherits List(Of MullIntersection)

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal capacity As Integer)
        MyBase.New(capacity)
    End Sub

    Public Sub New(ByVal collection As IEnumerable(Of MullIntersection))
        MyBase.New(collection)
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Matching is by reference (Is), not by value, and uses only the two upper windows. The
    ''' first match in list order wins, and Nothing is returned when none match. Passing Nothing
    ''' for a window matches an intersection whose slot is also Nothing.
    ''' </summary>
    Public Function FindByUpperWindows(ByVal UpperLeftWindow As AWindow, ByVal UpperRightWindow As AWindow) As MullIntersection
        Dim Intersection As MullIntersection
        For Each Intersection In Me
            If Intersection.UpperLeftWindow Is UpperLeftWindow And Intersection.UpperRightWindow Is UpperRightWindow Then
                Return Intersection
            End If
        Next
        Return Nothing
    End Function

#End Region

End Class


'***************************************************************************************************************************************
'***************************************************************************************************************************************
''' <summary>
''' A Class representing an intersection between grouped mulls in a collection of windows. Used when creating mull groupings
''' using mulls that outline the perimeter of grouped windows.</summary>
'''<remarks></remarks>
Public Class MullIntersection

#Region " Member Variables "

    ''' <summary>
    ''' Horizontal mulls are held left and right of the junction, and vertical ones above and
    ''' below it. One Mull object stored in both slots of a pair means it runs straight through;
    ''' see HMullContinues and VMullContinues.
    ''' </summary>
    Private m_LeftHMull As Mull
    Private m_RightHMull As Mull
    Private m_LowerVMull As Mull
    Private m_UpperVMull As Mull

    ''' <summary>
    ''' The four windows sit in the quadrants around the junction. When two adjacent quadrants
    ''' hold the same window, FillMullsFromWindows looks for no mull between them.
    ''' </summary>
    Private m_UpperLeftWindow As AWindow
    Private m_UpperRightWindow As AWindow
    Private m_LowerRightWindow As AWindow
    Private m_LowerLeftWindow As AWindow
    Private m_eAction As MullIntersectionActions
    Private m_eFillType As MullTypes

#End Region

    Public Sub New()
    End Sub

#Region " Properties "

    Public Property Action() As MullIntersectionActions
        Get
            Return m_eAction
        End Get
        Set(ByVal value As MullIntersectionActions)
            m_eAction = value
        End Set
    End Property

    Public Property MullTypeForFill() As MullTypes
        Get
            Return m_eFillType
        End Get
        Set(ByVal value As MullTypes)
            m_eFillType = value
        End Set
    End Property


    Public Property LeftHMull() As Mull
        Get
            Return m_LeftHMull
        End Get
        Set(ByVal Value As Mull)
            m_LeftHMull = Value
        End Set
    End Property

    Public Property RightHMull() As Mull
        Get
            Return m_RightHMull
        End Get
        Set(ByVal Value As Mull)
            m_RightHMull = Value
        End Set
    End Property

    Public Property LowerVMull() As Mull
        Get
            Return m_LowerVMull
        End Get
        Set(ByVal Value As Mull)
            m_LowerVMull = Value
        End Set
    End Property

    Public Property UpperVMull() As Mull
        Get
            Return m_UpperVMull
        End Get
        Set(ByVal Value As Mull)
            m_UpperVMull = Value
        End Set
    End Property


    Public Property UpperLeftWindow() As AWindow
        Get
            Return m_UpperLeftWindow
        End Get
        Set(ByVal Value As AWindow)
            m_UpperLeftWindow = Value
        End Set
    End Property
    Public Property UpperRightWindow() As AWindow
        Get
            Return m_UpperRightWindow
        End Get
        Set(ByVal Value As AWindow)
            m_UpperRightWindow = Value
        End Set
    End Property
    Public Property LowerRightWindow() As AWindow
        Get
            Return m_LowerRightWindow
        End Get
        Set(ByVal Value As AWindow)
            m_LowerRightWindow = Value
        End Set
    End Property
    Public Property LowerLeftWindow() As AWindow
        Get
            Return m_LowerLeftWindow
        End Get
        Set(ByVal Value As AWindow)
            m_LowerLeftWindow = Value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Slots are checked in the order left, right, upper, lower. A mull that continues through
    ''' the junction sits in two slots and is added twice.
    ''' </summary>
    Public Function GetMullsOfType(ByVal MullType As MullTypes) As MullList
        Dim TheMulls As New MullList(4)

        If Not Me.LeftHMull Is Nothing AndAlso Me.LeftHMull.MullType = MullType Then TheMulls.Add(Me.LeftHMull)
        If Not Me.RightHMull Is Nothing AndAlso Me.RightHMull.MullType = MullType Then TheMulls.Add(Me.RightHMull)
        If Not Me.UpperVMull Is Nothing AndAlso Me.UpperVMull.MullType = MullType Then TheMulls.Add(Me.UpperVMull)
        If Not Me.LowerVMull Is Nothing AndAlso Me.LowerVMull.MullType = MullType Then TheMulls.Add(Me.LowerVMull)

        Return TheMulls
    End Function

    ''' <summary>
    ''' This uses the same order and double-counting as GetMullsOfType. Empty slots are never
    ''' returned.
    ''' </summary>
    Public Function GetMullsNotOfType(ByVal MullType As MullTypes) As MullList
        Dim TheMulls As New MullList(4)

        If Not Me.LeftHMull Is Nothing AndAlso Me.LeftHMull.MullType <> MullType Then TheMulls.Add(Me.LeftHMull)
        If Not Me.RightHMull Is Nothing AndAlso Me.RightHMull.MullType <> MullType Then TheMulls.Add(Me.RightHMull)
        If Not Me.UpperVMull Is Nothing AndAlso Me.UpperVMull.MullType <> MullType Then TheMulls.Add(Me.UpperVMull)
        If Not Me.LowerVMull Is Nothing AndAlso Me.LowerVMull.MullType <> MullType Then TheMulls.Add(Me.LowerVMull)

        Return TheMulls
    End Function

    ''' <summary>
    ''' This is a reference comparison, and it is also True when both slots are Nothing.
    ''' </summary>
    Public Function HMullContinues() As Boolean
        Return Me.LeftHMull Is Me.RightHMull
    End Function

    ''' <summary>
    ''' Likewise, this is True when neither vertical slot is set.
    ''' </summary>
    Public Function VMullContinues() As Boolean
        Return Me.LowerVMull Is Me.UpperVMull
    End Function

#End Region

    ''' <summary>
    ''' Returns the number of actual mulls supporting this intersection
    ''' </summary>
    ''' <value></value>
    ''' <returns>An integer representing the number of mulls supporting this mull intersection</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MullPropertyCount() As Integer
        Get
            ' This counts filled slots, not distinct mulls. A continuing mull counts twice, so
            ' a result of 4 does not prove four separate mulls.
            Dim MulCount As Integer = 0

            If Not Me.UpperVMull Is Nothing Then MulCount += 1
            If Not Me.LowerVMull Is Nothing Then MulCount += 1
            If Not Me.LeftHMull Is Nothing Then MulCount += 1
            If Not Me.RightHMull Is Nothing Then MulCount += 1

            Return MulCount
        End Get
    End Property

    ''' <summary>
    ''' Updates the mulls for this connection by using the supporting windows. 
    ''' Assumeing that there is a glass line between the two windows 
    ''' (in either direction) this function will find ALL the
    ''' mulls that are connecting on that glass line and will update the current mull
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FillMullsFromWindows()
        ' Only empty slots are filled, and a mull already assigned is kept. A side is skipped
        ' when both windows on it are the same object. When they differ, both must be set, or
        ' the member access fails.
        If Me.UpperVMull Is Nothing AndAlso Me.UpperLeftWindow IsNot Me.UpperRightWindow Then
            Dim Mulls As MullList = Me.UpperLeftWindow.RightMulls.SetIntersection(Me.UpperRightWindow.LeftMulls)
            'Skip this side if there is nothing to connect
            If Mulls.Count <> 0 Then
                'Check to see if there is more than one and if there is find the
                'one with the lowest Starting Y coordinate (lowest left mull).
                '  This Mull is the one facing both windows.
                Me.UpperVMull = Mulls(0)
                ' Picks the candidate with the smallest StartY. The strict comparison keeps
                ' the earlier candidate on a tie.
                For counter500 As Integer = 1 To Mulls.Count - 1
                    If Mulls(counter500).StartY < Me.UpperVMull.StartY Then
                        Me.UpperVMull = Mulls(counter500)
                    End If
                Next
            End If
        End If

        If Me.LowerVMull Is Nothing AndAlso Me.LowerLeftWindow IsNot Me.LowerRightWindow Then
            Dim Mulls As MullList = Me.LowerLeftWindow.RightMulls.SetIntersection(Me.LowerRightWindow.LeftMulls)
            'Skip this side if there is nothing to connect
            If Mulls.Count <> 0 Then
                'Check to see if there is more than one and if there is find the
                'one with the hightest Ending Y coordinate (lowest left mull).
                '  This Mull is the one facing both windows.
                Me.LowerVMull = Mulls(0)
                ' The largest EndY wins, with the earlier candidate kept on ties.
                For counter501 As Integer = 1 To Mulls.Count - 1
                    If Mulls(counter501).EndY > Me.LowerVMull.EndY Then
                        Me.LowerVMull = Mulls(counter501)
                    End If
                Next
            End If
        End If

        ' The left horizontal slot lies between the lower-left and upper-left windows, so the
        ' lower window's top mulls are matched against the upper window's bottom mulls.
        If Me.LeftHMull Is Nothing AndAlso Me.LowerLeftWindow IsNot Me.UpperLeftWindow Then
            Dim Mulls As MullList = Me.LowerLeftWindow.TopMulls.SetIntersection(Me.UpperLeftWindow.BottomMulls)
            'Skip this side if there is nothing to connect
            If Mulls.Count <> 0 Then
                'Check to see if there is more than one and if there is find the
                'one with the rightmost left side (most right mull)
                '  This Mull is the one facing both windows.
                Me.LeftHMull = Mulls(0)
                ' The largest EndX wins, with the earlier candidate kept on ties.
                For counter502 As Integer = 1 To Mulls.Count - 1
                    If Mulls(counter502).EndX > Me.LeftHMull.EndX Then
                        Me.LeftHMull = Mulls(counter502)
                    End If
                Next
            End If
        End If

        If Me.RightHMull Is Nothing AndAlso Me.LowerRightWindow IsNot UpperRightWindow Then
            Dim Mulls As MullList = Me.LowerRightWindow.TopMulls.SetIntersection(Me.UpperRightWindow.BottomMulls)
            'Skip this side if there is nothing to connect
            If Mulls.Count <> 0 Then
                'Check to see if there is more than one and if there is find the
                'one with the most leftside right side (least right mull).
                '  This Mull is the one facing both windows.
                Me.RightHMull = Mulls(0)
                ' The smallest StartX wins, with the earlier candidate kept on ties.
                For counter503 As Integer = 1 To Mulls.Count - 1
                    If Mulls(counter503).StartX < Me.RightHMull.StartX Then
                        Me.RightHMull = Mulls(counter503)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gets the outer rectangle for a mull intersection 
    ''' </summary>
    ''' <returns>RectangleF</returns>
    ''' <remarks></remarks>
    Public Function GetOuterRectangle() As RenderControl.ZALDETIARectangleF
        ' The X extent spans from the left windows' EndX to the right windows' StartX, and the
        ' Y extent from the lower windows' EndY to the upper windows' StartY. With no upper
        ' vertical mull, only the lower windows set X; with no lower one, only the upper
        ' windows. With both, the outermost edges are used: left EndX values of 10 and 12 with
        ' right StartX values of 14 and 15 give Left 10 and Right 15. All four windows must be
        ' set.
        Dim Left, Right, Top, Bottom As Single

        If Me.UpperVMull Is Nothing Then
            Left = Me.LowerLeftWindow.EndX
            Right = Me.LowerRightWindow.StartX
        ElseIf Me.LowerVMull Is Nothing Then
            Left = Me.UpperLeftWindow.EndX
            Right = Me.UpperRightWindow.StartX
        Else
            Left = Math.Min(Me.LowerLeftWindow.EndX, Me.UpperLeftWindow.EndX)
            Right = Math.Max(Me.LowerRightWindow.StartX, Me.UpperRightWindow.StartX)
        End If

        If Me.LeftHMull Is Nothing Then
            Bottom = Me.LowerRightWindow.EndY
            Top = Me.UpperRightWindow.StartY
        ElseIf Me.RightHMull Is Nothing Then
            Bottom = Me.LowerLeftWindow.EndY
            Top = Me.UpperLeftWindow.StartY
        Else
            Bottom = Math.Min(Me.LowerLeftWindow.EndY, Me.LowerRightWindow.EndY)
            Top = Math.Max(Me.UpperLeftWindow.StartY, Me.UpperRightWindow.StartY)
        End If

        ' Arguments go in Left, Bottom, Right, Top order, as the method name says.
        Return RenderControl.ZALDETIARectangleF.FromLBRT(Left, Bottom, Right, Top)
    End Function


    ''' <summary>
    ''' Finds the maximum inner window coordinates for all the mulls. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInnerRectangle() As RenderControl.ZALDETIARectangleF
        ' Without all four mulls, this returns the outer rectangle. Otherwise the narrowest
        ' span is taken: with left EndX values of 10 and 12 and right StartX values of 14 and
        ' 15, Left is 12 and Right is 14. Aligned window edges then replace one axis with a
        ' mull's own extent.
        Dim Left, Right, Top, Bottom As Single

        ' if any of the mulls is missing then just do the outer rectangle
        If Me.UpperVMull Is Nothing Or Me.LowerVMull Is Nothing Or Me.LeftHMull Is Nothing Or Me.RightHMull Is Nothing Then
            Return GetOuterRectangle()
        End If

        ' there are 4 sets of windows that represent corners the opposite corner is at the mull 
        ' so the inner corner is as follows:
        ' LLW - right of LLW ULW - right of ULW
        ' LRW - left of LRW URW - left of URW

        Left = Math.Max(Me.LowerLeftWindow.EndX, Me.UpperLeftWindow.EndX)
        Right = Math.Min(Me.LowerRightWindow.StartX, Me.UpperRightWindow.StartX)
        Bottom = Math.Max(Me.LowerLeftWindow.EndY, Me.LowerRightWindow.EndY)
        Top = Math.Min(Me.UpperLeftWindow.StartY, Me.UpperRightWindow.StartY)


        ' this is a bit of a hack. Due to the mull algorithm you can get odd 
        ' horizontal or vertical offsets. 
        If GeneralMath.EqualWithinFiveDecimals(Me.UpperLeftWindow.StartY, Me.UpperRightWindow.StartY) Then
            ' this means that we have an upper mull that continues
            Dim bIsUpperMullContinuesWideThanLowerMull As Boolean = Me.VMullContinues
            If Not bIsUpperMullContinuesWideThanLowerMull Then
                If LessThanOrEqual(Me.LowerVMull.StartX, Me.UpperVMull.StartX) AndAlso _
                    LessThanOrEqual(Me.UpperVMull.EndX, Me.LowerVMull.EndX) Then
                    bIsUpperMullContinuesWideThanLowerMull = True
                End If
            End If
            ' The upper windows' StartY agree to five decimals, so the X extent becomes the
            ' lower vertical mull's StartX to EndX, replacing the window-based values.
            Left = Me.LowerVMull.StartX
            Right = Me.LowerVMull.EndX
        ElseIf GeneralMath.EqualWithinFiveDecimals(Me.LowerLeftWindow.EndY, Me.LowerRightWindow.EndY) Then
            ' got a lower mull -can't use the pinch bar heights 
            Dim bIsLowerMullContinuesWideThanUpperMull As Boolean = Me.VMullContinues
            If Not bIsLowerMullContinuesWideThanUpperMull Then
                If LessThanOrEqual(Me.UpperVMull.StartX, Me.LowerVMull.StartX) AndAlso _
                    LessThanOrEqual(Me.LowerVMull.EndX, Me.UpperVMull.EndX) Then
                    bIsLowerMullContinuesWideThanUpperMull = True
                End If
            End If
            ' This is checked only when the upper test fails. The lower windows' EndY agree,
            ' so the upper vertical mull's StartX to EndX is used.
            Left = Me.UpperVMull.StartX
            Right = Me.UpperVMull.EndX

        End If

        ' this is the same as above except with horizontal bar heights. 
        If GeneralMath.EqualWithinFiveDecimals(Me.LowerLeftWindow.EndX, Me.UpperLeftWindow.EndX) Then
            Dim bIsRightMullContinuesLongerThanLeftMull As Boolean = Me.HMullContinues
            If Not bIsRightMullContinuesLongerThanLeftMull Then
                If LessThanOrEqual(Me.RightHMull.StartY, Me.LeftHMull.StartY) AndAlso _
                    LessThanOrEqual(Me.LeftHMull.EndY, Me.RightHMull.EndY) Then
                    bIsRightMullContinuesLongerThanLeftMull = True
                End If
            End If
            ' The left windows' EndX agree to five decimals, so the Y extent becomes the right
            ' horizontal mull's StartY to EndY.
            Bottom = Me.RightHMull.StartY
            Top = Me.RightHMull.EndY
        ElseIf GeneralMath.EqualWithinFiveDecimals(Me.LowerRightWindow.StartX, Me.UpperRightWindow.StartX) Then

            Dim bIsLeftMullContinuesLongerThanRightMull As Boolean = Me.HMullContinues
            If Not bIsLeftMullContinuesLongerThanRightMull Then
                If LessThanOrEqual(Me.LeftHMull.StartY, Me.RightHMull.StartY) AndAlso _
                    LessThanOrEqual(Me.RightHMull.EndY, Me.LeftHMull.EndY) Then
                    bIsLeftMullContinuesLongerThanRightMull = True
                End If
            End If

            ' This applies only when the left test fails and the right windows' StartX agree.
            ' The left horizontal mull then sets the Y extent.
            Bottom = Me.LeftHMull.StartY
            Top = Me.LeftHMull.EndY
        End If
        Return RenderControl.ZALDETIARectangleF.FromLBRT(Left, Bottom, Right, Top)
    End Function

    ''' <summary>
    ''' This is a less-than-or-equal test that also accepts values
    ''' GeneralMath.EqualWithinFiveDecimals treats as equal, so a value slightly above RightVal
    ''' can still pass.
    ''' </summary>
    Private Function LessThanOrEqual(ByVal LeftVal As Single, ByVal RightVal As Single) As Boolean
        If LeftVal <= RightVal OrElse GeneralMath.EqualWithinFiveDecimals(LeftVal, RightVal) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns true if this windows all have the same parent and therefore can
    ''' be considered within the same window set. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsInsideWindowSet() As Boolean
        Get
            ' All four windows must be set. Windows without a parent that come before the
            ' first parented one are skipped. A missing parent after that counts as a
            ' mismatch, and all four windows without a parent gives True.
            Dim Window As AWindow
            Dim ParentSet As AWindowset = Nothing
            Dim Windows() As AWindow = {Me.LowerLeftWindow, Me.LowerRightWindow, Me.UpperLeftWindow, Me.UpperRightWindow}

            For Each Window In Windows
                If ParentSet Is Nothing Then
                    ParentSet = Window.ParentWindowset
                ElseIf ParentSet IsNot Window.ParentWindowset Then
                    Return False
                End If
            Next
            Return True

        End Get
    End Property


End Class

''' <summary>
''' This is a data holder for one end of a component joint. It computes nothing, and every
''' member defaults to zero, False or Nothing.
''' </summary>
Public Class EndWorkInfo
#Region " Private Variables "
    Private _ConnectedSegment As CompSegment
    Private _JointType As ComponentJointTypes
    Private _JointConstruction As ConstructionType
    ''' <summary>
    ''' An unset PointD here is (0, 0), not PointD.Empty, so IsEmpty cannot tell whether a cut
    ''' point was assigned.
    ''' </summary>
    Private _CutAngleExteriorPoint As PointD
    Private _CutAngleInteriorPoint As PointD
    ''' <summary>
    ''' These two use integer System.Drawing.Point, so any fractional position is lost, unlike
    ''' the PointD cut points above.
    ''' </summary>
    Private _RadiusCutAngleExteriorPoint As Point
    Private _RadiusCutAngleInteriorPoint As Point
    Private _RadiusCutAngleExteriorToInterior As Double
    Private _RadiusCutAngleInteriorToExterior As Double
    Private _CutAngleObtuse As Boolean
    Private _JointOpensToExterior As Boolean

    'These members (next two) are used tp calculate end work cut length only, Other places were calculated these values
    'have seperate members (to avoid override values while getting end work punch info and the cut length calculation)
    Private _CurrentSegmentOffsetForCutLength As Single
    Private _ConnectedSegmentOffsetForCutLength As Single
#End Region

#Region " Properties "
    Public Property ConnectedSegment() As CompSegment
        Get
            Return _ConnectedSegment
        End Get
        Set(ByVal value As CompSegment)
            _ConnectedSegment = value
        End Set
    End Property

    Public Property JointType() As ComponentJointTypes
        Get
            Return _JointType
        End Get
        Set(ByVal value As ComponentJointTypes)
            _JointType = value
        End Set
    End Property

    ''' <summary>
    ''' Determines if the current StructuralDesignJoint represents a cut angle
    ''' joint. This value will determine if a cut angle is used or two separate end works.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property JointConstruction() As ConstructionType
        Get
            Return _JointConstruction
        End Get
        Set(ByVal value As ConstructionType)
            _JointConstruction = value
        End Set
    End Property

    Public Property CutAngleExteriorPoint() As PointD
        Get
            Return _CutAngleExteriorPoint
        End Get
        Set(ByVal value As PointD)
            _CutAngleExteriorPoint = value
        End Set
    End Property

    Public Property CutAngleInteriorPoint() As PointD
        Get
            Return _CutAngleInteriorPoint
        End Get
        Set(ByVal value As PointD)
            _CutAngleInteriorPoint = value
        End Set
    End Property

    Public Property RadiusCutAngleExteriorPoint() As Point
        Get
            Return _RadiusCutAngleExteriorPoint
        End Get
        Set(ByVal value As Point)
            _RadiusCutAngleExteriorPoint = value
        End Set
    End Property

    Public Property RadiusCutAngleInteriorPoint() As Point
        Get
            Return _RadiusCutAngleInteriorPoint
        End Get
        Set(ByVal value As Point)
            _RadiusCutAngleInteriorPoint = value
        End Set
    End Property

    Public Property RadiusCutAngleExteriorToInterior() As Double
        Get
            Return _RadiusCutAngleExteriorToInterior
        End Get
        Set(ByVal value As Double)
            _RadiusCutAngleExteriorToInterior = value
        End Set
    End Property

    Public Property RadiusCutAngleInteriorToExterior() As Double
        Get
            Return _RadiusCutAngleInteriorToExterior
        End Get
        Set(ByVal value As Double)
            _RadiusCutAngleInteriorToExterior = value
        End Set
    End Property

    Public Property CutAngleObtuse() As Boolean
        Get
            Return _CutAngleObtuse
        End Get
        Set(ByVal value As Boolean)
            _CutAngleObtuse = value
        End Set
    End Property

    Public Property JointOpensToExterior() As Boolean
        Get
            Return _JointOpensToExterior
        End Get
        Set(ByVal value As Boolean)
            _JointOpensToExterior = value
        End Set
    End Property

    Public Property CurrentSegmentOffsetForCutLength() As Single
        Get
            Return _CurrentSegmentOffsetForCutLength
        End Get
        Set(ByVal value As Single)
            _CurrentSegmentOffsetForCutLength = value
        End Set
    End Property

    Public Property ConnectedSegmentOffsetForCutLength() As Single
        Get
            Return _ConnectedSegmentOffsetForCutLength
        End Get
        Set(ByVal value As Single)
            _ConnectedSegmentOffsetForCutLength = value
        End Set
    End Property

#End Region

End Class


''' <summary>
''' Used during the settings retrieval process.  This will be extended later.
''' </summary>
''' <remarks></remarks>
Public Structure CompSettings
    ''' <summary>
    ''' Being a Structure, these settings are copied on assignment and when passed ByVal, so
    ''' changing a copy leaves the source unchanged. All values start at zero or the enum's
    ''' default.
    ''' </summary>
    Public SillO As Single
    Public SideO As Single
    Public LeftSideO As Single
    Public RightSideO As Single
    Public HeadO As Single

    Public SillT As Single
    Public SideT As Single
    Public LeftSideT As Single
    Public RightSideT As Single
    Public HeadT As Single

#Region " New Tenon Properties "

    ''' <summary>
    ''' The tenon offsets sit behind properties but still live in the structure, so they copy
    ''' with it like the public fields.
    ''' </summary>
    Private _TenonSillO As Single
    Private _TenonSideO As Single
    Private _TenonLeftSideO As Single
    Private _TenonRightSideO As Single
    Private _TenonHeadO As Single


    Public Property TenonSillO() As Single
        Get
            Return _TenonSillO
        End Get
        Set(ByVal value As Single)
            _TenonSillO = value
        End Set
    End Property


    Public Property TenonSideO() As Single
        Get
            Return _TenonSideO
        End Get
        Set(ByVal value As Single)
            _TenonSideO = value
        End Set
    End Property


    Public Property TenonLeftSideO() As Single
        Get
            Return _TenonLeftSideO
        End Get
        Set(ByVal value As Single)
            _TenonLeftSideO = value
        End Set
    End Property


    Public Property TenonRightSideO() As Single
        Get
            Return _TenonRightSideO
        End Get
        Set(ByVal value As Single)
            _TenonRightSideO = value
        End Set
    End Property


    Public Property TenonHeadO() As Single
        Get
            Return _TenonHeadO
        End Get
        Set(ByVal value As Single)
            _TenonHeadO = value
        End Set
    End Property

#End Region

    Public RectSill As ConstructionType
    Public RectHead As ConstructionType
    Public PolyPointHead As ConstructionType
    Public PolyPointSill As ConstructionType
    Public PolyTrapSSide As ConstructionType
    Public PolyTrapTSide As ConstructionType
    Public PolyClipHead As ConstructionType
    Public PolyParaSill As ConstructionType
    ''' <summary>
    ''' This is marked Obsolete without the error flag, so uses compile with a warning and the
    ''' field still holds whatever is assigned.
    ''' </summary>
    <Obsolete("No logic around this joint type, use PolyTrapTSide")> _
    Public PolyParaHead As ConstructionType
    <Obsolete("No logic around this joint type, use RadEyeSill")> _
    Public RadSill As ConstructionType
    Public RadEyeSill As ConstructionType
    Public RadQEyeTSide As ConstructionType
    Public RadExtEyeSide As ConstructionType
    Public RadGothicHead As ConstructionType
End Structure
