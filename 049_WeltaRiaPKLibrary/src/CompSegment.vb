''' <summary>
''' Holds one component segment as a set of plain fields: its segment list, segment and orientation,
''' line and radius forms, joinery and cut angles, end points and length, radius geometry, overall
''' width and height, and a RadiusBox. The derived cut-angle values and obtuse flags sit behind
''' properties that store and return values without computing anything. Each EndWorkInfo property
''' creates an EndWorkInfo on its first read when none is set. Because this is a Structure, that new
''' object is stored only in the copy whose getter ran. Copies made after that share the same
''' instance.
''' </summary>
Public Structure CompSegment
  Public SegList As SegmentList
  Public Seg As ISegment
  Public Orientation As Orientation

  Public LineSeg As LineSegment
  Public RadSeg As RadiusSegment

  Public JoineryStartAngle As Double
  Public JoineryEndAngle As Double
  Public StartCutAngle As Double
  Public EndCutAngle As Double

  'Derived Radius Calculations
  Private _StartCutAngleObtuse As Boolean
  Private _EndCutAngleObtuse As Boolean
  Private _RadiusStartCutAngle As Double
  Private _RadiusEndCutAngle As Double
  Private _LinealStartCutAngle As Double
  Private _LinealEndCutAngle As Double

  Public Property StartCutAngleObtuse() As Boolean
    Get
      Return _StartCutAngleObtuse
    End Get
    Set(ByVal value As Boolean)
      _StartCutAngleObtuse = value
    End Set
  End Property

  Public Property EndCutAngleObtuse() As Boolean
    Get
      Return _EndCutAngleObtuse
    End Get
    Set(ByVal value As Boolean)
      _EndCutAngleObtuse = value
    End Set
  End Property

  Public Property RadiusStartCutAngle() As Double
    Get
      Return _RadiusStartCutAngle
    End Get
    Set(ByVal value As Double)
      _RadiusStartCutAngle = value
    End Set
  End Property

  Public Property RadiusEndCutAngle() As Double
    Get
      Return _RadiusEndCutAngle
    End Get
    Set(ByVal value As Double)
      _RadiusEndCutAngle = value
    End Set
  End Property

  Public Property LinealStartCutAngle() As Double
    Get
      Return _LinealStartCutAngle
    End Get
    Set(ByVal value As Double)
      _LinealStartCutAngle = value
    End Set
  End Property

  Public Property LinealEndCutAngle() As Double
    Get
      Return _LinealEndCutAngle
    End Get
    Set(ByVal value As Double)
      _LinealEndCutAngle = value
    End Set
  End Property


  Private m_StartPointWork As EndWorkInfo
  Public Property EndWorkStartPoint() As EndWorkInfo
    Get
      If m_StartPointWork Is Nothing Then
        m_StartPointWork = New EndWorkInfo
      End If
      Return m_StartPointWork
    End Get
    Set(ByVal value As EndWorkInfo)
      m_StartPointWork = value
    End Set
  End Property

  Private m_EndPointWork As EndWorkInfo
  Public Property EndWorkEndPoint() As EndWorkInfo
    Get
      If m_EndPointWork Is Nothing Then
        m_EndPointWork = New EndWorkInfo
      End If
      Return m_EndPointWork
    End Get
    Set(ByVal value As EndWorkInfo)
      m_EndPointWork = value
    End Set
  End Property

  Public StartPoint As Point
  Public EndPoint As Point
  Public CompLength As Double

  ' Radius Information
  Public OSRadius As Single
  Public ISRadius As Single
  Public RadiusStartAngle As Double
  Public RadiusEndAngle As Double
  Public RadiusSweepAngle As Double

  'Information for OA Width and Height
  'Adding these here, since they are not always for the 
  'end over end dimension
  Public OAWidth As Single
  Public OAHeight As Single
  Public RadiusBox As RadiusBox

End Structure
