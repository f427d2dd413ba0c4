''' <summary>
''' A contract for copying state from a source object passed as Object.
''' </summary>
Public Interface ICopyable
    Sub Copy(ByVal SourceObject As Object)
End Interface
