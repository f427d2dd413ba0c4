''' <summary>
''' How a GrooveAdorner cuts grooves into a panel: the grooves' count (or the spacing that gives it), their minimum distance,
''' thickness and orientation, and the offsets of the division they share. GrooveAdorner reads and sets it.
''' </summary>
Public Class GrooveAdornerCalculationSpecifications
    Inherits ACalculationSpecification

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
    End Sub

    Public Property DrawGrooves As Boolean = True
    Public Property GrooveThickness As Double
    Public Property GrooveOrientation As GeneralOrientations
    ''' <summary>0 lets GrooveAdorner work the count out of DesiredSpacing.</summary>
    Public Property GrooveCount As Integer
    Public Property DesiredSpacing As Double
    Public Property DesiredSpacingRoundingDirection As CommonLibrary.GeneralMath.RoundDirection = CommonLibrary.GeneralMath.RoundDirection.Nearest
    Public Property GrooveMinDistance As Double
    Public Property DivisionSizeOffset As Double
    Public Property LeftDivisionSizeOffset As Double
    Public Property RightDivisionSizeOffset As Double
    Public Property DrawGrooveToOffset As Double

    ''' <summary>The most grooves a panel takes, whatever the count or spacing asks (the filtering sets it from the
    ''' largest answer of the groove count question).</summary>
    Public Property MaximumSupportedGrooveCount As Integer = 1000
    ''' <summary>The answer of the groove type question the grooves were drawn for (set by the filtering).</summary>
    Public Property GrooveTypeAnswerName As String

    ''' <summary>The most grooves the minimum distance leaves room for (set by GrooveAdorner).</summary>
    Friend m_MaximumGrooveCount As Integer = Integer.MaxValue
    Public ReadOnly Property MaximumGrooveCount As Integer
        Get
            Return m_MaximumGrooveCount
        End Get
    End Property

    ''' <summary>The spacing GrooveAdorner worked out for the grooves it placed.</summary>
    Friend m_GrooveSpacing As Double
    Public ReadOnly Property GrooveSpacing As Double
        Get
            Return m_GrooveSpacing
        End Get
    End Property

    Protected Overrides Function GetClonedInstance() As ACalculationSpecification
        Return New GrooveAdornerCalculationSpecifications(AssignedADP)
    End Function

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As ACalculationSpecification)
        MyBase.CopyFromExisting(SourceObject)
        Dim source = TryCast(SourceObject, GrooveAdornerCalculationSpecifications)
        If source Is Nothing Then Return
        DrawGrooves = source.DrawGrooves
        GrooveThickness = source.GrooveThickness
        GrooveOrientation = source.GrooveOrientation
        GrooveCount = source.GrooveCount
        DesiredSpacing = source.DesiredSpacing
        DesiredSpacingRoundingDirection = source.DesiredSpacingRoundingDirection
        GrooveMinDistance = source.GrooveMinDistance
        DivisionSizeOffset = source.DivisionSizeOffset
        LeftDivisionSizeOffset = source.LeftDivisionSizeOffset
        RightDivisionSizeOffset = source.RightDivisionSizeOffset
        DrawGrooveToOffset = source.DrawGrooveToOffset
        MaximumSupportedGrooveCount = source.MaximumSupportedGrooveCount
        GrooveTypeAnswerName = source.GrooveTypeAnswerName
    End Sub
End Class

''' <summary>
''' How a ClavosAdorner places its clavos on a wood panel: their type, size and positions (and the positions it settled on),
''' the clearances they need, over the panel's own offsets. Used by ClavosAdorner.
''' </summary>
Public Class ClavosAdornerCalculationSpecifications
    Inherits StileAndRailWoodPanelCalculationSpecifications

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
    End Sub

    Public Property ClavosType As ClavosAdorner.ClavosTypes
    Public Property ClavosSize As Double
    Public Property DiamondClavosSizeOrientation As ClavosAdorner.DiamondClavosSizeOrientation
    Public Property ClavosHorizontalPosition As ClavosAdorner.ClavosHorizontalPositions = ClavosAdorner.ClavosHorizontalPositions.BestFit
    Public Property ClavosVerticalPosition As ClavosAdorner.ClavosVerticalPositions = ClavosAdorner.ClavosVerticalPositions.BestFit
    ''' <summary>The positions Recalculate settled on (BestFit resolved).</summary>
    Public Property ActualHorizontalPosition As ClavosAdorner.ClavosHorizontalPositions
    Public Property ActualVerticalPosition As ClavosAdorner.ClavosVerticalPositions
    Public Property ClavosHorizontalClearance As Double
    Public Property ClavosVerticalClearance As Double
    Public Property DrawOffsetPanelComponents As Boolean

    Protected Overrides Function GetClonedInstance() As ACalculationSpecification
        Return New ClavosAdornerCalculationSpecifications(AssignedADP)
    End Function

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As ACalculationSpecification)
        MyBase.CopyFromExisting(SourceObject)
        Dim source = TryCast(SourceObject, ClavosAdornerCalculationSpecifications)
        If source Is Nothing Then Return
        ClavosType = source.ClavosType
        ClavosSize = source.ClavosSize
        DiamondClavosSizeOrientation = source.DiamondClavosSizeOrientation
        ClavosHorizontalPosition = source.ClavosHorizontalPosition
        ClavosVerticalPosition = source.ClavosVerticalPosition
        ClavosHorizontalClearance = source.ClavosHorizontalClearance
        ClavosVerticalClearance = source.ClavosVerticalClearance
        DrawOffsetPanelComponents = source.DrawOffsetPanelComponents
    End Sub
End Class
