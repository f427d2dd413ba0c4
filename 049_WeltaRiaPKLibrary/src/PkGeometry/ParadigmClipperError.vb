Option Explicit On
Option Strict On

Imports ZALDETIA.CommonLibrary

Namespace PkGeometry

    ''' <summary>
    ''' Used to identify the cause of the Paradigm clipper error. Each type has a unique 
    ''' Id corresponding to its integer value.
    ''' </summary>
    Public Class ParadigmClipperError
        Inherits AEnumeration

#Region " ANumeration Singleton Fields "

        ''' <summary>
        ''' Shape must have at least 3 points.
        ''' </summary>
        Public Shared ReadOnly NotEnoughPoints As New ParadigmClipperError(1, Nothing, _
                                   "Shape must have at least 3 points.")

        ''' <summary>
        ''' Shape has edges that don't connect to edges in the shape.
        ''' </summary>
        Public Shared ReadOnly DisconnectedEdges As New ParadigmClipperError(2, Nothing, _
                                   "Shape has edges that don't connect to edges in the shape.")

        ''' <summary>
        ''' Shape has additional edges after it's closed.
        ''' </summary>
        Public Shared ReadOnly ClosedWithExtraEdge As New ParadigmClipperError(3, Nothing, _
                                   "Shape has additional edges after it's closed.")

        ''' <summary>
        ''' The last edge's end point must be the first edge's start point.
        ''' </summary>
        Public Shared ReadOnly OpenPath As New ParadigmClipperError(4, Nothing, _
          "The last edge's end point must be the first edge's start point.")

        ''' <summary>
        ''' The mull has a shape that is not supported.
        ''' </summary>
        Public Shared ReadOnly UnsupportedMullShape As New ParadigmClipperError(5, _
          Nothing, "The mull has a shape that is not supported.")

        ''' <summary>
        ''' The tolerance can not be less than zero.
        ''' </summary>
        Public Shared ReadOnly NegativeTolerance As New ParadigmClipperError(6, Nothing, _
          "The tolerance can not be less than zero.")

        ''' <summary>
        ''' Scale must be greater than zero.
        ''' </summary>
        Public Shared ReadOnly PositiveScale As New ParadigmClipperError(7, Nothing, _
        "Scale must be greater than zero.")

        ''' <summary>
        ''' Prime type is not supported for GenerateFromLayer.
        ''' </summary>
        Public Shared ReadOnly PrimeTypeNotSupported As New ParadigmClipperError(8, Nothing, _
        "Prime type is not supported for GenerateFromLayer.", _
        "Prime [{0}] is not supported for GenerateFromLayer.")

        ''' <summary>
        ''' The poly path / shape was not added to the clipping task.
        ''' </summary>
        Public Shared ReadOnly PathNotAdded As New ParadigmClipperError(9, Nothing, _
        "The poly path / shape was not added to the clipping task.")

        ''' <summary>
        ''' Offset operation failed. Unable to determine offset for edge.
        ''' </summary>
        Public Shared ReadOnly OffsetNotFoundForEdge As New ParadigmClipperError(10, _
        Nothing, "Offset operation failed. Unable to determine offset for edge.")

        ''' <summary>
        ''' A line with the same start and end point is not valid.
        ''' </summary>
        Public Shared ReadOnly InvalidLine As New ParadigmClipperError(11, Nothing, _
        "A line with the same start and end point is not valid.")

        ''' <summary>
        ''' The operation expects a single result.
        ''' </summary>
        Public Shared ReadOnly OperationExpectsSingleResult As New ParadigmClipperError(12, _
        Nothing, "The operation expects a single result.", _
        "The {0} operation expects a single result. Result count: {1}.")

        ''' <summary>
        ''' Arcs that share start or end points require the same offset value.
        ''' </summary>
        Public Shared ReadOnly OffsetArcValue As New ParadigmClipperError(13, Nothing, _
        "Arcs that share start or end points require the same offset value.")

        ''' <summary>
        ''' Offset value is not valid. Scaled offset value is too close to zero.
        ''' </summary>
        Public Shared ReadOnly OffsetMinValue As New ParadigmClipperError(14, Nothing, _
        "Offset value is not valid. Scaled offset value is too close to zero.")

        ''' <summary>
        ''' Offset operation failed. Unable to find an expected intersection.
        ''' </summary>
        Public Shared ReadOnly OffsetIntersectionExpected As New ParadigmClipperError(15, _
        Nothing, "Offset operation failed. Unable to find an expected intersection.")

        ''' <summary>
        ''' Error creating the offset shape from the offset points.
        ''' </summary>
        Public Shared ReadOnly OffsetBuildResultError As New ParadigmClipperError(16, _
        Nothing, "Error creating the offset shape from the offset points.")

        ''' <summary>
        ''' Collection of edges is not valid.
        ''' </summary>
        Public Shared ReadOnly InvalidEdgeCollection As New ParadigmClipperError(17, _
        Nothing, "Collection of edges is not valid.")

        ''' <summary>
        ''' The result of a clipper action is not valid.
        ''' </summary>
        Public Shared ReadOnly ClipperActionInvalidResult As New ParadigmClipperError( _
        18, Nothing, "The result of a clipper action is not valid.")

        ''' <summary>
        ''' The shape (collection of edges) is expected to be simple. Edges 
        ''' can only intersect at start and end points.
        ''' </summary>
        Public Shared ReadOnly SimpleShapeExpected As New ParadigmClipperError(19, _
        Nothing, "The shape (collection of edges) is expected to be simple. " & _
        "Edges can only intersect at start and end points.")

        ''' <summary>
        ''' The offset operation does not allow a mix of positive and negative offsets.
        ''' </summary>
        Public Shared ReadOnly InvalidOffsets As New ParadigmClipperError(20, _
        Nothing, "The offset operation does not allow a mix of positive and " & _
        "negative offsets.")

        ''' <summary>
        ''' The ScaleFactor and PointTolerance differ and are expected to be the same.
        ''' </summary>
        Public Shared ReadOnly ScaleInfoDiffers As New ParadigmClipperError(21, _
        Nothing, "The ScaleFactor and PointTolerance differ " & _
        "and are expected to be the same.")

        ''' <summary>
        ''' There was an unexpected error.
        ''' </summary>
        Public Shared ReadOnly UnexpectedError As New ParadigmClipperError(22, _
        Nothing, "There was an unexpected error.")

        ''' <summary>
        ''' Offset value is not valid. The offset operation does not support positive and 
        ''' negative offsets in the same offset operation.
        ''' </summary>
        Public Shared ReadOnly OffsetPositiveNegative As New ParadigmClipperError(23, _
        Nothing, "Offset value is not valid. The offset operation does " & _
        "not support positive and negative offsets in the same operation.")

        ''' <summary>
        ''' Provides information about an operation is not supported for a specifc object.
        ''' </summary>
        Public Shared ReadOnly EdgeOperationNotSupported As New ParadigmClipperError(24, Nothing,
                                                                             "Operation not supported for edge type.", "{0} operation is not supported for {1}")

#End Region

#Region " AEnumeration Implementation "

        ''' <summary>
        ''' Shared field initialisers run before this body, so every error instance exists when
        ''' names are copied from the field names. That is why each is created with Nothing as its
        ''' name.
        ''' </summary>
        Shared Sub New()
            SetNamesToMatchFieldNames(Of ParadigmClipperError)()
        End Sub

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' This fixed text is set by the constructor and becomes the exception message when no
        ''' message parts are given.
        ''' </summary>
        Private ReadOnly _message As String
        ''' <summary>
        ''' Description of the error.
        ''' </summary>
        Public ReadOnly Property Message() As String
            <System.Diagnostics.DebuggerStepThrough()> _
            Get
                Return _message
            End Get
        End Property

        ''' <summary>
        ''' Only errors created with the four-argument constructor have a format; for all others
        ''' this is Nothing.
        ''' </summary>
        Private ReadOnly _exceptionMessageFormat As String
        ''' <summary>
        ''' Exception message format for User Thrown Exceptions
        ''' </summary>
        Protected Friend ReadOnly Property ExceptionMessageFormat() As String
            <System.Diagnostics.DebuggerStepThrough()> _
            Get
                Return _exceptionMessageFormat
            End Get
        End Property

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Used to validate the scale is not 0.
        ''' </summary>
        ''' <param name="scale">The scale value to validate.</param>
        Public Shared Sub ValidateScale(ByVal scale As UInt32)
            ' Scale is unsigned, so zero is the only invalid value. Every conversion in Extensions
            ' that takes a scale calls this before dividing or multiplying.
            If scale = 0 Then
                ' Exception builds a new ParadigmClipperException on each access, so each throw
                ' gets its own instance and stack trace.
                Throw PositiveScale.Exception
            End If
        End Sub

        ''' <summary>
        ''' Used to validate the delta is not negative.
        ''' </summary>
        ''' <param name="delta">The delta value to validate.</param>
        <Obsolete("Replaced by ValidateToleranceDelta.", True)>
        Public Shared Sub ValidateToleranceDistance(ByVal delta As Double)
            ' The member is marked obsolete as an error, so any call fails to compile; the body
            ' only forwards.
            ValidateToleranceDelta(delta)
        End Sub

        ''' <summary>
        ''' Used to validate the delta is not negative.
        ''' </summary>
        ''' <param name="delta">The delta value to validate.</param>
        Public Shared Sub ValidateToleranceDelta(ByVal delta As Double)
            ' Zero is an allowed tolerance; only values below it are rejected.
            If delta < 0 Then
                Throw NegativeTolerance.Exception
            End If
        End Sub

        ''' <summary>
        ''' Creates a Clipper Error of the given type.
        ''' </summary>
        ''' <param name="id">The error ID.</param>
        ''' <param name="message">The error message.</param>
        Protected Sub New(ByVal id As Integer, ByVal name As String, ByVal message As String)
            ' Name is Nothing for every error declared above, and the shared constructor sets it
            ' from the field name afterwards.
            MyBase.New(id, name)
            _message = message
        End Sub

        ''' <summary>
        ''' Creates a Clipper Error of the given type.
        ''' </summary>
        ''' <param name="id">The error ID.</param>
        ''' <param name="message">The error message.</param>
        ''' <param name="exceptionFormat">The exception message format.</param>
        Protected Sub New(ByVal id As Integer, ByVal name As String, ByVal message As String, _
                            ByVal exceptionFormat As String)
            ' This chains to the three-argument constructor so Message is set the same way; only
            ' the format is extra.
            MyClass.New(id, name, message)
            _exceptionMessageFormat = exceptionFormat
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Gets a clipper exception object
        ''' </summary>
        ''' <value>Returns a new ParadigmClipperException instance.</value>
        Public ReadOnly Property Exception() As ParadigmClipperException
            <System.Diagnostics.DebuggerStepThrough()> _
            Get
                ' The error's Message becomes the exception text.
                Return New ParadigmClipperException(Me)
            End Get
        End Property

        ''' <summary>
        ''' Gets a compound exception object.
        ''' </summary>
        ''' <param name="messageParts">The message parts to combine with this 
        ''' error.</param>
        ''' <value>Returns a new ParadigmClipperException instance.</value>
        ''' <remarks>Primarily used when the exception message requires string 
        ''' concatenation.</remarks>
        Public ReadOnly Property Exception(ByVal ParamArray messageParts As String()) As _
            ParadigmClipperException
            <System.Diagnostics.DebuggerStepThrough()> _
            Get
                ' The parts fill the format placeholders in order. For example,
                ' OperationExpectsSingleResult with "Union" and "2" gives "The Union operation
                ' expects a single result. Result count: 2." Only errors that have a format can be
                ' used here, because String.Format throws ArgumentNullException on a Nothing
                ' format.
                Return New ParadigmClipperException(Me, messageParts)
            End Get
        End Property

#End Region

    End Class

End Namespace
