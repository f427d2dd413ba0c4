''' <summary>
''' Holds measurements as independent Double fields, each read and written through a property with
''' no validation. The fields are start and end coordinates, width, height, short side, head length,
''' radius, and minor and major radius. Nothing is derived here: Width and Height are not computed
''' from the start and end values, and every value stays 0 until set. Being a class, an instance is
''' shared by reference among all holders.
''' </summary>
Public Class GeneralMeasurements
  Private dStartX As Double
  Private dStartY As Double
  Private dEndX As Double
  Private dEndY As Double
  Private dWidth As Double
  Private dHeight As Double
  Private dShortSide As Double
  Private dHeadLength As Double
  Private dRadius As Double
  Private dMinorRadius As Double
  Private dMajorRadius As Double

  Public Property StartX() As Double
    Get
      Return dStartX
    End Get
    Set(ByVal Value As Double)
      dStartX = Value
    End Set
  End Property

  Public Property StartY() As Double
    Get
      Return dStartY
    End Get
    Set(ByVal Value As Double)
      dStartY = Value
    End Set
  End Property

  Public Property EndX() As Double
    Get
      Return dEndX
    End Get
    Set(ByVal Value As Double)
      dEndX = Value
    End Set
  End Property

  Public Property EndY() As Double
    Get
      Return dEndY
    End Get
    Set(ByVal Value As Double)
      dEndY = Value
    End Set
  End Property

  Public Property Width() As Double
    Get
      Return dWidth
    End Get
    Set(ByVal Value As Double)
      dWidth = Value
    End Set
  End Property

  Public Property Height() As Double
    Get
      Return dHeight
    End Get
    Set(ByVal Value As Double)
      dHeight = Value
    End Set
  End Property

  Public Property ShortSide() As Double
    Get
      Return dShortSide
    End Get
    Set(ByVal Value As Double)
      dShortSide = Value
    End Set
  End Property

  Public Property HeadLength() As Double
    Get
      Return dHeadLength
    End Get
    Set(ByVal Value As Double)
      dHeadLength = Value
    End Set
  End Property

  Public Property Radius() As Double
    Get
      Return dRadius
    End Get
    Set(ByVal Value As Double)
      dRadius = Value
    End Set
  End Property

  Public Property MinorRadius() As Double
    Get
      Return dMinorRadius
    End Get
    Set(ByVal Value As Double)
      dMinorRadius = Value
    End Set
  End Property

  Public Property MajorRadius() As Double
    Get
      Return dMajorRadius
    End Get
    Set(ByVal Value As Double)
      dMajorRadius = Value
    End Set
  End Property
End Class

#Region " Imports statements "
#End Region

#Region " GeneralMeasurements CH#0020 11/16/11 "
#End Region
