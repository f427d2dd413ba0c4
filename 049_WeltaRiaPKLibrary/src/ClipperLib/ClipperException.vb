' Defines the exception type raised by the ClipperLib code; it carries only a message.
Namespace ClipperLib
Friend Class ClipperException
    Inherits Exception
    Public Sub New(ByVal description As String)
        MyBase.New(description)
    End Sub
End Class
End Namespace
