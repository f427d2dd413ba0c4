''' <summary>
''' A template measurement defined by a list of component angle pairs.
''' </summary>
Public Interface IComponentPairAngleTemplateMeasurement
    Inherits ITemplateMeasurement
    ReadOnly Property ComponentPairs() As List(Of ComponentAnglePair)

End Interface
