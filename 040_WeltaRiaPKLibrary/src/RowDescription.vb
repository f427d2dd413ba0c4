''' <summary>
''' Holds one row's descriptive attributes as plain public String fields, including size values such
''' as FrameWidth and FrameHeight, so nothing here parses or validates them, and each field stays
''' Nothing until a caller assigns it.
''' </summary>
Public Structure RowDescription
    Public Description As String
    Public Name As String
    Public UnitType As String
    Public FrameWidth As String
    Public FrameHeight As String
    Public Jamb As String
    Public Casing As String
    Public Facing As String
    Public InCasing As String
    Public NailingFin As String
    Public DoorStyle As String
    Public JambMaterial As String
    Public Swing As String
    Public Operation As String
    Public GlassType As String
    Public Hardware As String
    Public Screen As String
    Public ExteriorFinish As String
    Public InteriorFinish As String
    Public GrilleColor As String
    Public GrilleType As String
    Public GrilleLayout As String
    Public GrillePattern As String
    Public StackType As String
End Structure
