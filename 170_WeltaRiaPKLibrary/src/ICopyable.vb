''' <summary>
''' SourceObject is typed as Object, so each implementation must check the runtime type itself.
''' </summary>
Public Interface ICopyable
    ''' <summary>
    ''' Copy all essential items from the SOURCE Object into the local instance.
    ''' </summary>
    ''' <param name="SourceObject">Source Object to COPY</param>
    ''' <remarks></remarks>
    Sub Copy(ByVal SourceObject As Object)
End Interface
