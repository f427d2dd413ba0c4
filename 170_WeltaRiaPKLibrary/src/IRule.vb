''' <summary>
''' Minimal rule contract exposing only an integer ID that can be read and set.
''' </summary>
Public Interface IRule
    Property ID() As Integer
End Interface
