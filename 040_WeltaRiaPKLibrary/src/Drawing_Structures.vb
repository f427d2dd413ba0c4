' Provides double-precision geometric value types and the model of a mull intersection used for
' elevation drawing. PointD and BoundsD are point and edge values whose Empty members and
' overloaded equality let callers test for an unset value. MullIntersection records the four mulls
' and four windows that meet at one corner. FillMullsFromWindows derives any unset mull from the
' neighbouring windows' mull lists, and GetOuterRectangle and GetInnerRectangle then branch on
' which mull slots are filled, so filling must run first if the rectangles are to use derived
' mulls. MullIntersectionList finds an intersection by its two upper windows, and
' GeneralMeasurements is a plain bag of shape measurements.
Imports DorroTo.RenderControl
Imports ZALDETIA.CommonLibrary
Imports System.Drawing

#Region " Point D Structure "

''' <summary>
''' Double-precision point. Empty is the NaN/NaN point, not the origin, so a real point at (0,0) is
''' not treated as empty.
''' </summary>
Public Structure PointD

    Public X As Double
    Public Y As Double

    Public Sub New(ByVal NewX As Double, ByVal NewY As Double)
        Me.X = NewX
        Me.Y = NewY
    End Sub

    Public Sub New(ByVal SourcePoint As PointF)
        Me.X = SourcePoint.X
        Me.Y = SourcePoint.Y
    End Sub

    Public Sub New(ByVal SourcePoint As System.Drawing.Point)
        Me.X = SourcePoint.X
        Me.Y = SourcePoint.Y
    End Sub


    ''' <summary>
    ''' Builds a new NaN point on each read. NaN cannot be tested with the = operator on Double,
    ''' which is why the equality operator below compares through Object.Equals.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As PointD
        Get
            Dim NewEmpty As New PointD(Double.NaN, Double.NaN)
            Return NewEmpty
        End Get
    End Property

    Public ReadOnly Property IsEmpty() As Boolean

        Get

            ' This works because Double.Equals treats NaN as equal to NaN. A point with only one
            ' NaN coordinate is not empty.
            If Me = PointD.Empty Then
                Return True
            Else
                Return False
            End If

        End Get

    End Property

    ''' <summary>
    ''' CInt rounds each coordinate to the nearest integer, with halves going to the even value, so
    ''' (2.5, 3.5) becomes (2, 4).
    ''' </summary>
    Public Function GeneratePoint() As System.Drawing.Point
        Return New System.Drawing.Point(CInt(Me.X), CInt(Me.Y))
    End Function

    ''' <summary>
    ''' CSng narrows each coordinate to single precision, so digits beyond about seven significant
    ''' figures are lost.
    ''' </summary>
    Public Function GeneratePointF() As PointF
        Return New PointF(CSng(Me.X), CSng(Me.Y))
    End Function


    Public Shared Operator +(ByVal Item1 As PointD, ByVal Item2 As PointD) As PointD

        ' Starting from Empty does no harm because both fields are overwritten; for example
        ' (1,2)+(3,5) gives (4,7). A NaN in either operand carries into the result.
        Dim NewPoint As PointD = PointD.Empty
        NewPoint.X = Item1.X + Item2.X
        NewPoint.Y = Item1.Y + Item2.Y

        Return NewPoint

    End Operator

    Public Shared Operator -(ByVal Item1 As PointD, ByVal Item2 As PointD) As PointD

        Dim NewPoint As PointD = PointD.Empty
        NewPoint.X = Item1.X - Item2.X
        NewPoint.Y = Item1.Y - Item2.Y

        Return NewPoint

    End Operator

    Public Shared Operator =(ByVal Item1 As PointD, ByVal Item2 As PointD) As Boolean

        ' Object.Equals boxes each Double and calls Double.Equals, which is exact with no
        ' tolerance, so 0.1+0.2 and 0.3 compare unequal while NaN equals NaN. Or evaluates both
        ' comparisons.
        If Not Object.Equals(Item1.X, Item2.X) Or Not Object.Equals(Item1.Y, Item2.Y) Then
            Return False
        Else
            Return True
        End If

    End Operator

    Public Shared Operator <>(ByVal Item1 As PointD, ByVal Item2 As PointD) As Boolean

        ' Defined through = so the two operators always agree, including on NaN.
        If Item1 = Item2 Then
            Return False
        Else
            Return True
        End If

    End Operator

    Public Overrides Function ToString() As String

        ' Double.ToString uses the current culture, so the decimal separator follows the thread's
        ' culture.
        Return "{X=" & Me.X.ToString & ", Y=" & Me.Y.ToString & "}"

    End Function

End Structure

#End Region

#Region " Bounds Structure "

''' <summary>
''' Double-precision edges of an area. Nothing enforces Left &lt;= Right or any order of Top and
''' Bottom.
''' </summary>
Public Structure BoundsD

    Public Left As Double
    Public Right As Double
    Public Top As Double
    Public Bottom As Double

    Public Sub New(ByVal NewLeft As Double, ByVal NewRight As Double, _
        ByVal NewTop As Double, ByVal NewBottom As Double)

        Me.Left = NewLeft
        Me.Right = NewRight
        Me.Top = NewTop
        Me.Bottom = NewBottom

    End Sub

    Public Shared ReadOnly Property Empty() As BoundsD
        Get
            ' Empty is all four edges at zero, so a genuine zero-size bounds at the origin also
            ' reports IsEmpty.
            Dim NewEmpty As New BoundsD(0, 0, 0, 0)
            Return NewEmpty
        End Get
    End Property

    Public ReadOnly Property IsEmpty() As Boolean

        Get

            If Me = BoundsD.Empty Then
                Return True
            Else
                Return False
            End If

        End Get

    End Property


    Public Shared Operator =(ByVal Item1 As BoundsD, ByVal Item2 As BoundsD) As Boolean

        ' Compares each edge exactly through Double.Equals, by the same rules as PointD: no
        ' tolerance, and NaN equal to NaN.
        If Not Object.Equals(Item1.Left, Item2.Left) Or _
            Not Object.Equals(Item1.Right, Item2.Right) Or _
                Not Object.Equals(Item1.Top, Item2.Top) Or _
                Not Object.Equals(Item1.Bottom, Item2.Bottom) Then
            Return False
        Else
            Return True
        End If

    End Operator

    Public Shared Operator <>(ByVal Item1 As BoundsD, ByVal Item2 As BoundsD) As Boolean

        If Item1 = Item2 Then
            Return False
        Else
            Return True
        End If

    End Operator

    Public Overrides Function ToString() As String

        Return "{L=" & Me.Left.ToString & _
                ", R=" & Me.Right.ToString & _
                ", T=" & Me.Top.ToString & _
                ", B=" & Me.Bottom.ToString & "}"

    End Function

End Structure

#End Region

''' <summary>
''' Typed list of intersections. The constructors only forward to List(Of T).
''' </summary>
Public Class MullIntersectionList
    Inherits List(Of MullIntersection)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal capacity As Integer)
        MyBase.New(capacity)
    End Sub

    Public Sub New(ByVal collection As IEnumerable(Of MullIntersection))
        MyBase.New(collection)
    End Sub

    ''' <summary>
    ''' Linear scan that matches both windows by reference identity (Is), not by value, and returns
    ''' the first match in list order or Nothing. Passing Nothing for a window matches entries whose
    ''' window slot is unset.
    ''' </summary>
    Public Function FindByUpperWindows(ByVal UpperLeftWindow As AWindow, _
        ByVal UpperRightWindow As AWindow) As MullIntersection

        For Each MullInstance As MullIntersection In Me

            If MullInstance.UpperLeftWindow Is UpperLeftWindow And _
                MullInstance.UpperRightWindow Is UpperRightWindow Then

                Return MullInstance
            End If

        Next

        Return Nothing

    End Function

End Class

''' <summary>
''' MullIntersection class that holds the four mulls and the four windows that meet
''' at the corners of the intersection.
''' </summary>
Public Class MullIntersection

#Region " Private Variables "

    ''' <summary>
    ''' A mull slot may be Nothing when no mull meets the intersection from that side. The same Mull
    ''' instance can sit in both horizontal slots or both vertical slots; HMullContinues and
    ''' VMullContinues test for that.
    ''' </summary>
    Private m_LeftHMull As Mull
    Private m_RightHMull As Mull
    Private m_LowerVMull As Mull
    Private m_UpperVMull As Mull
    Private m_UpperLeftWindow As AWindow
    Private m_UpperRightWindow As AWindow
    Private m_LowerRightWindow As AWindow
    Private m_LowerLeftWindow As AWindow
    ''' <summary>
    ''' Stored for callers; no method in this class reads Action or the fill type.
    ''' </summary>
    Private m_eAction As MullIntersectionActions
    Private m_eFillType As MullTypes

#End Region

#Region " Public Properties "

    Public Property Action() As MullIntersectionActions
        Get
            Return m_eAction
        End Get
        Set(ByVal Value As MullIntersectionActions)
            m_eAction = Value
        End Set
    End Property

    Public Property MullTypeForFill() As MullTypes
        Get
            Return m_eFillType
        End Get
        Set(ByVal Value As MullTypes)
            m_eFillType = Value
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

#Region " Public Functions "

    ''' <summary>
    ''' Get the mulls of type mulltypes
    ''' </summary>
    Public Function GetMullsOfType(ByVal MullType As MullTypes) As MullList

        ' Checks the slots in the order left, right, upper, lower. A mull that fills two slots is
        ' added twice. The capacity of 4 matches the four slots.
        Dim oReturn As New MullList(4)

        If Not Me.LeftHMull Is Nothing AndAlso Me.LeftHMull.MullType = MullType Then
            oReturn.Add(Me.LeftHMull)
        End If

        If Not Me.RightHMull Is Nothing AndAlso Me.RightHMull.MullType = MullType Then
            oReturn.Add(Me.RightHMull)
        End If
        If Not Me.UpperVMull Is Nothing AndAlso Me.UpperVMull.MullType = MullType Then
            oReturn.Add(Me.UpperVMull)
        End If

        If Not Me.LowerVMull Is Nothing AndAlso Me.LowerVMull.MullType = MullType Then
            oReturn.Add(Me.LowerVMull)
        End If

        Return oReturn

    End Function

    ''' <summary>
    ''' Get the mulls not of type mulltypes
    ''' </summary>
    Public Function GetMullsNotOfType(ByVal MullType As MullTypes) As MullList

        Dim oReturn As New MullList(4)

        ' The complement of GetMullsOfType over the non-Nothing slots, in the same order and with
        ' the same double entry for a mull that fills two slots.
        If Not Me.LeftHMull Is Nothing AndAlso Not Me.LeftHMull.MullType = MullType Then
            oReturn.Add(Me.LeftHMull)
        End If

        If Not Me.RightHMull Is Nothing AndAlso Not Me.RightHMull.MullType = MullType Then
            oReturn.Add(Me.RightHMull)
        End If

        If Not Me.UpperVMull Is Nothing AndAlso Not Me.UpperVMull.MullType = MullType Then
            oReturn.Add(Me.UpperVMull)
        End If

        If Not Me.LowerVMull Is Nothing AndAlso Not Me.LowerVMull.MullType = MullType Then
            oReturn.Add(Me.LowerVMull)
        End If

        Return oReturn

    End Function

    ''' <summary>
    ''' Checks if Hmull continues
    ''' </summary>
    Public Function HMullContinues() As Boolean

        ' Reference comparison: true when one Mull object fills both horizontal slots, and also
        ' when both slots are Nothing.
        Return (Me.LeftHMull Is Me.RightHMull)

    End Function

    ''' <summary>
    ''' Checks if Vmull continues
    ''' </summary>
    Public Function VMullContinues() As Boolean

        ' Same test for the vertical slots, so two Nothing slots also count as continuing.
        Return (Me.LowerVMull Is Me.UpperVMull)

    End Function

    ''' <summary>
    ''' Gets the number of mull property
    ''' </summary>
    Public ReadOnly Property MullPropertyCount() As Integer
        Get
            ' Counts the filled slots, from 0 to 4. A mull that fills two slots is counted once
            ' per slot.
            Dim iCounter As Integer = 0
            If Not Me.UpperVMull Is Nothing Then
                iCounter += 1
            End If

            If Not Me.LowerVMull Is Nothing Then
                iCounter += 1
            End If

            If Not Me.LeftHMull Is Nothing Then
                iCounter += 1
            End If

            If Not Me.RightHMull Is Nothing Then
                iCounter += 1
            End If

            Return iCounter
        End Get
    End Property

    ''' <summary>
    ''' This method is used to fill unavailable Mulls in MullInstance objects
    ''' </summary>
    Public Sub FillMullsFromWindows()

        'Get UpperVMull if it is not already set.
        If Me.UpperVMull Is Nothing AndAlso Not Me.UpperLeftWindow Is Me.UpperRightWindow Then

            ' Reached only when UpperVMull is still unset and the two upper windows are different
            ' objects, so a slot that is already set is never overwritten. From the list
            ' SetIntersection returns for the left window's right mulls and the right window's
            ' left mulls, the loop keeps the mull with the smallest StartY. The strict < keeps the
            ' earliest of tied candidates, so StartY values 10, 4, 4 select index 1. An empty
            ' result leaves the slot Nothing.
            Dim oClippedMulls As MullList = Me.UpperLeftWindow.RightMulls.SetIntersection(Me.UpperRightWindow.LeftMulls)

            If oClippedMulls.Count <> 0 Then

                Me.UpperVMull = oClippedMulls(0)

                For i As Integer = 1 To oClippedMulls.Count - 1

                    If oClippedMulls(i).StartY < Me.UpperVMull.StartY Then
                        Me.UpperVMull = oClippedMulls(i)
                    End If

                Next

            End If

        End If

        'Get LowerVMull if it is not already set.
        If Me.LowerVMull Is Nothing AndAlso Not Me.LowerLeftWindow Is Me.LowerRightWindow Then

            ' Same pattern for the lower windows, but it keeps the candidate with the largest
            ' EndY.
            Dim oClippedMulls As MullList = Me.LowerLeftWindow.RightMulls.SetIntersection(Me.LowerRightWindow.LeftMulls)

            If oClippedMulls.Count <> 0 Then

                Me.LowerVMull = oClippedMulls(0)

                For iCount As Integer = 1 To oClippedMulls.Count - 1

                    If oClippedMulls(iCount).EndY > Me.LowerVMull.EndY Then
                        Me.LowerVMull = oClippedMulls(iCount)
                    End If

                Next

            End If

        End If

        'Get LeftHMull if it is not already set.
        If Me.LeftHMull Is Nothing AndAlso Not Me.LowerLeftWindow Is Me.UpperLeftWindow Then

            ' The left horizontal mull is chosen from the lower-left window's top mulls and the
            ' upper-left window's bottom mulls, keeping the candidate with the largest EndX.
            Dim oClippedMulls As MullList = Me.LowerLeftWindow.TopMulls.SetIntersection(Me.UpperLeftWindow.BottomMulls)

            If oClippedMulls.Count <> 0 Then

                Me.LeftHMull = oClippedMulls(0)

                For i As Integer = 1 To oClippedMulls.Count - 1

                    If oClippedMulls(i).EndX > Me.LeftHMull.EndX Then
                        Me.LeftHMull = oClippedMulls(i)
                    End If

                Next

            End If

        End If

        'Get RightHMull if it is not already set.
        If Me.RightHMull Is Nothing AndAlso Not Me.LowerRightWindow Is Me.UpperRightWindow Then

            ' The right side keeps the candidate with the smallest StartX.
            Dim oClippedMulls As MullList = Me.LowerRightWindow.TopMulls.SetIntersection(Me.UpperRightWindow.BottomMulls)

            If oClippedMulls.Count <> 0 Then

                Me.RightHMull = oClippedMulls(0)

                For i As Integer = 1 To oClippedMulls.Count - 1

                    If oClippedMulls(i).StartX < Me.RightHMull.StartX Then
                        Me.RightHMull = oClippedMulls(i)
                    End If

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Gets the maximum rectangle that could fit within the corner formed by the four
    ''' glasses that contains the intersection.
    ''' </summary>
    Public Function GetOuterRectangle() As ZALDETIARectangleF

        ' Takes the widest gap between the windows. Horizontally that is the smaller of the left
        ' windows' EndX and the larger of the right windows' StartX. When a vertical mull slot is
        ' Nothing, only the windows on the other vertical side are used, and when both are Nothing
        ' the lower windows are used. For example, left EndX 10 and 12 with right StartX 14 and 13
        ' give 10 and 14.
        Dim NewLeft As Single
        Dim NewTop As Single
        Dim NewRight As Single
        Dim NewBottom As Single

        If Me.UpperVMull Is Nothing Then

            NewRight = LowerLeftWindow.EndX
            NewLeft = LowerRightWindow.StartX

        ElseIf Me.LowerVMull Is Nothing Then

            NewRight = UpperLeftWindow.EndX
            NewLeft = UpperRightWindow.StartX

        Else

            NewRight = Math.Min(LowerLeftWindow.EndX, UpperLeftWindow.EndX)
            NewLeft = Math.Max(LowerRightWindow.StartX, UpperRightWindow.StartX)

        End If

        ' The vertical extent follows the same rule from the lower windows' EndY and the upper
        ' windows' StartY. With no left horizontal mull only the right-hand windows are used, and
        ' that includes the case where both horizontal slots are Nothing.
        If Me.LeftHMull Is Nothing Then

            NewBottom = LowerRightWindow.EndY
            NewTop = UpperRightWindow.StartY

        ElseIf Me.RightHMull Is Nothing Then

            NewBottom = LowerLeftWindow.EndY
            NewTop = UpperLeftWindow.StartY

        Else

            NewBottom = Math.Min(LowerLeftWindow.EndY, LowerRightWindow.EndY)
            NewTop = Math.Max(UpperLeftWindow.StartY, UpperRightWindow.StartY)

        End If

        ' FromLBRT gets the left windows' edge, held in NewRight, as its first argument and the
        ' right windows' edge, held in NewLeft, as its third. The lower windows' EndY goes in the
        ' second argument and the upper windows' StartY in the fourth.
        Return ZALDETIARectangleF.FromLBRT(NewRight, NewBottom, NewLeft, NewTop)

    End Function

    ''' <summary>
    ''' Gets the maximum rectangle that could fit within the side of the four glasses
    ''' surrounding the intersection.
    ''' </summary>
    Public Function GetInnerRectangle() As ZALDETIARectangleF

        ' The inner rectangle needs all four mulls. If any slot is Nothing, the outer rectangle is
        ' returned unchanged.
        If Me.UpperVMull Is Nothing Or Me.LowerVMull Is Nothing Or _
            Me.LeftHMull Is Nothing Or Me.RightHMull Is Nothing Then

            Return GetOuterRectangle()

        End If

        ' Narrowest gap: the larger of the left windows' EndX, the smaller of the right windows'
        ' StartX, and likewise the larger lower EndY and the smaller upper StartY. This is the
        ' opposite choice from GetOuterRectangle, so its example of 10, 12 and 14, 13 gives 12 and
        ' 13 here.
        Dim NewLeft, NewRight, NewTop, NewBottom As Single
        NewLeft = Math.Max(Me.LowerLeftWindow.EndX, _
            Me.UpperLeftWindow.EndX)

        NewRight = Math.Min(Me.LowerRightWindow.StartX, _
            Me.UpperRightWindow.StartX)


        NewTop = Math.Max(Me.LowerLeftWindow.EndY, _
            Me.LowerRightWindow.EndY)


        NewBottom = Math.Min(Me.UpperLeftWindow.StartY, _
            Me.UpperRightWindow.StartY)

        ' When GeneralMath.EqualWithinFiveDecimals reports the two upper windows' StartY as equal,
        ' the horizontal extent is replaced by the lower vertical mull's StartX to EndX.
        ' Otherwise, if the lower windows' EndY are reported equal, the upper vertical mull's
        ' extent is used. If neither holds, the window-based values stay; if both hold, only the
        ' first branch runs.
        If GeneralMath.EqualWithinFiveDecimals(Me.UpperLeftWindow.StartY, _
            Me.UpperRightWindow.StartY) Then

            Dim bVContinues As Boolean = Me.VMullContinues()

            If Not bVContinues Then

                If (Me.LessThanOrEqual(Me.LowerVMull.StartX, _
                    Me.UpperVMull.StartX)) AndAlso _
                        (Me.LessThanOrEqual(Me.UpperVMull.EndX, _
                            Me.LowerVMull.EndX)) Then

                    bVContinues = True

                End If

            End If

            NewLeft = Me.LowerVMull.StartX
            NewRight = Me.LowerVMull.EndX

        ElseIf GeneralMath.EqualWithinFiveDecimals(Me.LowerLeftWindow.EndY, _
              Me.LowerRightWindow.EndY) Then

            Dim bVContinues As Boolean = Me.VMullContinues()

            If Not bVContinues Then

                If (Me.LessThanOrEqual(Me.UpperVMull.StartX, _
                    Me.LowerVMull.StartX)) AndAlso _
                        (Me.LessThanOrEqual(Me.LowerVMull.EndX, _
                            Me.UpperVMull.EndX)) Then

                    bVContinues = True

                End If

            End If

            NewLeft = Me.UpperVMull.StartX
            NewRight = Me.UpperVMull.EndX

        End If

        ' Same choice for the vertical extent. Equal EndX on the left windows takes the right
        ' horizontal mull's StartY to EndY; otherwise equal StartX on the right windows takes the
        ' left horizontal mull's.
        If GeneralMath.EqualWithinFiveDecimals(Me.LowerLeftWindow.EndX, _
            Me.UpperLeftWindow.EndX) Then

            Dim bHContinues As Boolean = Me.HMullContinues

            If Not bHContinues Then

                If (Me.LessThanOrEqual(Me.RightHMull.StartY, _
                    Me.LeftHMull.StartY)) AndAlso _
                        (Me.LessThanOrEqual(Me.LeftHMull.EndY, _
                            Me.RightHMull.EndY)) Then

                    bHContinues = True

                End If

            End If

            NewTop = Me.RightHMull.StartY
            NewBottom = Me.RightHMull.EndY

        ElseIf GeneralMath.EqualWithinFiveDecimals(Me.LowerRightWindow.StartX, _
             Me.UpperRightWindow.StartX) Then

            Dim bHContinues As Boolean = Me.HMullContinues

            If Not bHContinues Then

                If (Me.LessThanOrEqual(Me.LeftHMull.StartY, _
                    Me.RightHMull.StartY)) AndAlso _
                        (Me.LessThanOrEqual(Me.RightHMull.EndY, _
                            Me.LeftHMull.EndY)) Then

                    bHContinues = True

                End If

            End If

            NewTop = Me.LeftHMull.StartY
            NewBottom = Me.LeftHMull.EndY

        End If

        ' NewTop, taken from the lower windows' EndY or a mull's StartY, fills the second argument
        ' and NewBottom the fourth, the same sides GetOuterRectangle fills.
        Return ZALDETIARectangleF.FromLBRT(NewLeft, NewTop, NewRight, NewBottom)

    End Function

    ''' <summary>
    ''' Evaluates Lessthan or Equal
    ''' </summary>
    Private Function LessThanOrEqual(ByVal LeftVal As Single, _
       ByVal RightVal As Single) As Boolean

        ' True when LeftVal <= RightVal, or when LeftVal is larger but
        ' GeneralMath.EqualWithinFiveDecimals reports the two values equal, so a tiny rounding
        ' excess does not fail the test.
        If Not LeftVal <= RightVal Then

            If Not GeneralMath.EqualWithinFiveDecimals(LeftVal, RightVal) Then
                Return False
            End If

        End If

        Return True

    End Function

#End Region

End Class

''' <summary>
''' Mutable holder with no validation or derived values. Every field starts at 0 and is set on its
''' own, so Width is not kept in step with StartX and EndX.
''' </summary>
Public Class GeneralMeasurements

#Region " Private Variables "

    Private dStartX As Double
    Private dStartY As Double
    Private dEndX As Double
    Private dEndY As Double
    Private dWidth As Double
    Private dHeight As Double
    Private dShortSide As Double
    Private dHeadLength As Double
    Private dRadius As Double
    Private dMinorRadius As Double
    Private dMajorRadius As Double

#End Region

#Region " Public Properties "

    Public Property StartX() As Double
        Get
            Return Me.dStartX
        End Get
        Set(ByVal value As Double)
            Me.dStartX = value
        End Set
    End Property

    Public Property StartY() As Double
        Get
            Return Me.dStartY
        End Get
        Set(ByVal value As Double)
            Me.dStartY = value
        End Set
    End Property

    Public Property EndX() As Double
        Get
            Return Me.dEndX
        End Get
        Set(ByVal value As Double)
            Me.dEndX = value
        End Set
    End Property

    Public Property EndY() As Double
        Get
            Return Me.dEndY
        End Get
        Set(ByVal value As Double)
            Me.dEndY = value
        End Set
    End Property

    Public Property Width() As Double
        Get
            Return Me.dWidth
        End Get
        Set(ByVal value As Double)
            Me.dWidth = value
        End Set
    End Property

    Public Property Height() As Double
        Get
            Return Me.dHeight
        End Get
        Set(ByVal value As Double)
            Me.dHeight = value
        End Set
    End Property

    Public Property ShortSide() As Double
        Get
            Return Me.dShortSide
        End Get
        Set(ByVal value As Double)
            Me.dShortSide = value
        End Set
    End Property

    Public Property HeadLength() As Double
        Get
            Return Me.dHeadLength
        End Get
        Set(ByVal value As Double)
            Me.dHeadLength = value
        End Set
    End Property

    Public Property Radius() As Double
        Get
            Return Me.dRadius
        End Get
        Set(ByVal value As Double)
            Me.dRadius = value
        End Set
    End Property

    Public Property MinorRadius() As Double
        Get
            Return Me.dMinorRadius
        End Get
        Set(ByVal value As Double)
            Me.dMinorRadius = value
        End Set
    End Property

    Public Property MajorRadius() As Double
        Get
            Return Me.dMajorRadius
        End Get
        Set(ByVal value As Double)
            Me.dMajorRadius = value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()

    End Sub

#End Region

End Class
