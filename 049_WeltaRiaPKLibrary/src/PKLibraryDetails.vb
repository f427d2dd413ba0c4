''' <summary>
''' Pairs an integer ID with a name; the constructor sets both.
''' </summary>
Public Structure PKLibraryDetails
  Public ID As Int32
  Public Name As String

  Public Sub New(ByVal NewID As Int32, NewName As String)
    ID = NewID
    Me.Name = NewName
  End Sub

End Structure
