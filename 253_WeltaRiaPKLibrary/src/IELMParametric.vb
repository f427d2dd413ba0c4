''' <summary>
''' Declares the contract for a parametric ELM item that has a parent item through
''' ParentELMParametric and is linked to neighbouring items through its starting and ending item
''' lists, with separate Base getters for each side. Geometry comes from Length, Thickness and
''' RotationAngle, and GetAbsoluteRotationalAngle returns a separate Double. Connection points come
''' back as name-to-PointD pairs, either all of them or only the unused ones.
''' </summary>
Public Interface IELMParametric
    ''' <summary>
    ''' The type of ELM object to be created
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ELMType() As ELMParametricTypes
    ' Members its implementers implement.
    Property EndingItems() As System.Collections.Generic.List(Of AELMParametric)
    Property Length() As Double
    Property Thickness() As Double
    Function GetBaseStartingItems() As System.Collections.Generic.List(Of AELMParametric)
    Function GetBaseEndingItems() As System.Collections.Generic.List(Of AELMParametric)
    Function GetAllConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
    Function GetAllUnusedConnectionPoints() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, PointD))
    Sub SwapStartingEndingItems()
    Function GetAbsoluteRotationalAngle() As Double
    Property ParentELMParametric() As AELMParametric
    Property RotationAngle() As Double
    Property StartingItems() As System.Collections.Generic.List(Of AELMParametric)
End Interface
