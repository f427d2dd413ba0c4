Option Explicit On
Option Strict On

Imports ZALDETIA.CommonLibrary

Namespace PkGeometry

    ''' <summary>
    ''' This is a fixed set of orientations, each with four flags: whether the points start from the
    ''' lower left, and which way shapes, arcs and lines run. Ids 1 to 5 identify the instances.
    ''' </summary>
    Public Class ShapeEdgeOrientation
        Inherits AEnumeration

#Region " ANumeration Singleton Fields "

        ''' <summary>
        ''' These are only readable names for True and False. The first constructor argument uses
        ''' them for the lower-left flag, not for a direction.
        ''' </summary>
        Private Const CW As Boolean = True
        Private Const CCW As Boolean = False

        ''' <summary>The points are ordered clockwise as defined in GetOrientation. 
        ''' Has an open, concave top.</summary>
        Public Shared ReadOnly Clockwise As New ShapeEdgeOrientation(1, Nothing, _
                               CCW, CW, CW, CW)

        ''' <summary>The points are ordered counter clockwise as defined in 
        ''' GetOrientation. Has a closed, convex top.</summary>
        Public Shared ReadOnly CounterClockwise As New ShapeEdgeOrientation(2, Nothing, _
                               CCW, CCW, CCW, CCW)

        ''' <summary>The points are ordered clockwise as defined in 
        ''' GetOrientation and starts from the lower left point. Has an open bottom.</summary>
        Public Shared ReadOnly ClockwiseBottomLeft As New ShapeEdgeOrientation(3, _
                               Nothing, CW, CW, CW, CW)

        ''' <summary>The points are ordered counter clockwise as defined in GetOrientation and 
        ''' starts from the lower left point. Has a closed bottom.</summary>
        Public Shared ReadOnly CounterClockwiseBottomLeft As New ShapeEdgeOrientation(4, _
                               Nothing, CW, CCW, CCW, CCW)

        ''' <summary>Has a convex start point. Has a convex top, open bottom.</summary>
        Public Shared ReadOnly CommonPrime As New ShapeEdgeOrientation(5, _
                               Nothing, CW, CW, CCW, CW)

#End Region

#Region " AEnumeration Implementation "

        ''' <summary>
        ''' Automatically sets AEnumeration Name properties based on their field name.
        ''' </summary>
        Shared Sub New()
            ' This runs after the five shared fields above exist, giving each the name of its
            ' field.
            SetNamesToMatchFieldNames(Of ShapeEdgeOrientation)()
        End Sub

#End Region

#Region " Fields "

        ''' <summary>
        ''' These fields are written only by the constructor, so each shared instance keeps its
        ''' flags unchanged.
        ''' </summary>
        Private _clockwiseArc As Boolean
        Private _clockwiseLine As Boolean
        Private _clockwiseShape As Boolean
        Private _fromLowerLeft As Boolean

#End Region

#Region " Properties "

        ''' <summary>Indicates the ClockwiseArc value of the ShapeEdgeOrientation.
        ''' </summary>
        Public ReadOnly Property ClockwiseArc() As Boolean
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return _clockwiseArc
            End Get
        End Property

        ''' <summary>Indicates the ClockwiseLine value of the ShapeEdgeOrientation.
        ''' </summary>
        Public ReadOnly Property ClockwiseLine() As Boolean
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return _clockwiseLine
            End Get
        End Property

        ''' <summary>Indicates the ClockwiseShape value of the ShapeEdgeOrientation.
        ''' </summary>
        Public ReadOnly Property ClockwiseShape() As Boolean
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return _clockwiseShape
            End Get
        End Property

        ''' <summary>Indicates the FromLowerLeft value of the ShapeEdgeOrientation.
        ''' </summary>
        Public ReadOnly Property FromLowerLeft() As Boolean
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return _fromLowerLeft
            End Get
        End Property

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Constructs a ShapeEdgeOrientation with the given orientation values.
        ''' </summary>
        ''' <param name="id">The unique id.</param>
        ''' <param name="name">The name.</param>
        ''' <param name="lowerLeft">Indicates the points start from the lower left point.</param>
        ''' <param name="cwShape">Indicates the shape is clockwise.</param>
        ''' <param name="cwArc">Indicates the arcs are clockwise.</param>
        ''' <param name="cwLine">Indicates the lines are clockwise.</param>
        Protected Sub New(ByVal id As Integer, ByVal name As String, ByVal lowerLeft As _
          Boolean, ByVal cwShape As Boolean, ByVal cwArc As Boolean, ByVal cwLine As Boolean)
            ' The argument order is lowerLeft, cwShape, cwArc, cwLine, not the field order.
            ' Clockwise passes (CCW, CW, CW, CW): not from the lower left, with clockwise shape,
            ' arcs and lines. CommonPrime differs from ClockwiseBottomLeft only in its
            ' counter-clockwise arcs.
            MyBase.New(id, name)
            _clockwiseArc = cwArc
            _clockwiseLine = cwLine
            _clockwiseShape = cwShape
            _fromLowerLeft = lowerLeft
        End Sub

#End Region

    End Class

End Namespace
