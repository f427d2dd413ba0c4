Public Class OverallSizeProperties
  Sub New()
  End Sub
  ''' <summary>
  ''' The getters create a default Point on first read when none was assigned.
  ''' </summary>
  Sub New(startPoint As Point, endPoint As Point)
    Me.New()
    Me.StartPoint = startPoint
    Me.EndPoint = endPoint
  End Sub
  Private m_StartPoint As Point
  Public Property StartPoint As Point
    Get
      If m_StartPoint Is Nothing Then
        m_StartPoint = New Point()
      End If
      Return m_StartPoint
    End Get
    Set
      m_StartPoint = Value
    End Set
  End Property
  Private m_EndPoint As Point
  Public Property EndPoint As Point
    Get
      If m_EndPoint Is Nothing Then
        m_EndPoint = New Point()
      End If
      Return m_EndPoint
    End Get
    Set
      m_EndPoint = Value
    End Set
  End Property
  ''' <summary>
  ''' EndPoint.X minus StartPoint.X, which is negative when the end lies left of the start.
  ''' Example: from 10 to 40 gives 30. Reads through the properties, so a default Point is created when none was assigned.
  ''' </summary>
  Public ReadOnly Property Width As Single
    Get
      Return EndPoint.X - StartPoint.X
    End Get
  End Property
  Public ReadOnly Property Height As Single
    Get
      Return EndPoint.Y - StartPoint.Y
    End Get
  End Property
End Class
