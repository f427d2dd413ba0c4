' Declares value-type records that carry the drawing state for a parametric unit, per-row
' breakdowns of glass, grille, hardware, screen and size options, and grouped descriptions with
' their settings. Because each is a Structure, assigning one copies its fields. Array, Dictionary
' and interface-typed fields are references, though, so copies share the same underlying
' collections. A new instance holds Nothing in every String and reference field, 0 in numeric and
' enum fields and False in Boolean flags, so callers must fill in whatever they later read.
Imports System.Drawing
Imports WeltaRia.Interface

Imports System.Runtime.InteropServices

#Region "PK Structures"
Public Structure DrawingInformation
    Public DrawUnit As Boolean
    ''' <summary>
    ''' Passing True to Obsolete turns any use of these two fields into a compile error. They remain
    ''' members, however, so they still take part when the structure is copied.
    ''' </summary>
    <Obsolete("The GlassOffsetAttrTable and DLOOffsetAttrTable properties are obsolete. Any custom code using them can instead use DataAccess.GetGlobalSystemSetting to load the settings.", True)> Public GlassOffsetAttrTable As Integer
    <Obsolete("The GlassOffsetAttrTable and DLOOffsetAttrTable properties are obsolete. Any custom code using them can instead use DataAccess.GetGlobalSystemSetting to load the settings.", True)> Public DLOOffsetAttrTable As Integer
    Public ProductType As ProductTypes
    Public Shape As WindowTypes
    Public Operation As String
    Public ParametricName As String
    Public DeleteGlass As Boolean
    Public GrilleAppID As Integer
    Public GrillePatternID As Integer
    Public GlassCount As Integer
    Public UnitWide As Integer
    ''' <summary>
    ''' GlassCount, UnitWide and CurrentUnitProcessing start at 0 in a new instance. Nothing in the
    ''' structure ties CurrentUnitProcessing to UnitWide, so any range check belongs to the caller.
    ''' </summary>
    Public CurrentUnitProcessing As Integer
    Public Parameters As ParametricParameterList
    ''' <summary>
    ''' Dictionary is a reference type, so copying a DrawingInformation shares this map, and an
    ''' entry added through one copy shows in the other.
    ''' </summary>
    Public UnitParameters As Dictionary(Of Integer, ParametricParameterList)
    Public CurrentUnitGlassList As GlassList
    Public FinalGlassList As GlassList
    ''' <summary>
    ''' Number of Glasses including any Glass Representatives (equal to FinalGlassList.Count if no Glass Representatives exist)
    ''' </summary>
    Public HackedGlassCount As Integer
    ''' <summary>
    ''' Typed as ICollection, so any collection can be supplied; it starts as Nothing and must be
    ''' assigned before errors are added.
    ''' </summary>
    Public DrawingErrors As ICollection(Of String)
End Structure
''' <summary>
''' Used by WindowManufacturingBiz.GetGardenWindowRowDescription(RowDescription and String description as byref variables) to set the calculation options
''' </summary>
Public Structure GardenWindowCalculationOptions
    ''' <summary>
    ''' KeepSize is 0, so an options value left unset means KeepSize.
    ''' </summary>
    Public KeepGrowStatus As KeepGrowOptions
End Structure


Public Structure GlassBreakDown
    Public Glazing As String
    Public Type As String
    Public BreatherTube As String
    Public Tint As String
    Public Tempered As String
    Public Other As String
    Public Argon As String
    Public TintOther As String
    Public Obscure As String
    Public ObsLoc As String
    Public Strength As String
    Public Makeup As String
    Public Laminated As String
    Public Spacer As String
    ''' <summary>
    ''' The row, unit and position counters default to 0, so a zero alone does not tell a filled
    ''' breakdown from an unset one.
    ''' </summary>
    Public Row As Integer
    Public Unit As Integer
    Public UnitNumberOfDO As Integer
    Public Rowposition As Integer
    Public DONum As Integer
    'F/I/O
    Public Decorative As String
    Public CamingColor As String
    Public ExtPaneType As String
    Public ExtPaneTempered As String
    Public IntPaneType As String
    Public IntPaneTempered As String
    Public StandardThickness As String
    Public InsideLiteThick As String
    Public OutsideLiteThick As String
    'Rparams
    Public Config As String

    Public Desc As String
    Public DOLocation As String

    ''' <summary>
    ''' The row boundary flags default to False; a unit or DO entry is marked first or last only by
    ''' code that sets these flags.
    ''' </summary>
    Public RowFirstUnit As Boolean
    Public RowLastUnit As Boolean
    Public RowFirstDO As Boolean
    Public RowLastDO As Boolean
End Structure

Public Structure GrilleBreakDown
    Public App As String
    Public AppColor As String
    Public Pattern As String
    Public Layout As String
    Public Desc As String
    Public Row As Integer
    Public Unit As Integer
    Public UnitNumberOfDO As Integer
    Public Rowposition As Integer
    Public DoNum As Integer
    Public DOLocation As String
    Public RowFirstUnit As Boolean
    Public RowLastUnit As Boolean
    Public RowFirstDO As Boolean
    Public RowLastDO As Boolean
End Structure

Public Structure HardwareBreakDown
    Public Type As String
    Public Handle As String
    Public Lockset As String
    Public KeyedLock As String
    Public KeyedAlike As String
    Public Color As String
    Public SecondaryLock As String
    Public DoubleLock As String
    Public Egress As String
    Public CoastGuard As String
    Public BalanceCovers As String
    Public CrankCovers As String
    Public SashLifts As String
    Public SashFinish As String
    Public HingeType As String
    Public HingeFinish As String
    Public Description As String
    Public Prep As String
    Public DummyHandle As String
End Structure

Public Structure RadiusBox
    ''' <summary>
    ''' System.Drawing.Point holds Integer coordinates, so both ends start at (0, 0) and fractional
    ''' positions must be rounded before they are stored.
    ''' </summary>
    Public StartPoint As Point
    Public EndPoint As Point
End Structure

Public Structure RowDescription
    ''' <summary>
    ''' Every field is a String, so sizes such as FrameWidth are held as text, and any arithmetic on
    ''' them needs the caller to parse them.
    ''' </summary>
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

Public Structure SashBreakDown
    Public Egress As String
    Public Drywall As String
End Structure

''' <summary>
''' Unlike the glass and grille breakdowns, screens carry first and last flags per screen rather
''' than per DO, and they have no DO number.
''' </summary>
Public Structure ScreenBreakDown
    Public Color As String
    Public Mesh As String
    Public Type As String
    Public ShippedSeparate As String
    Public Desc As String
    Public Row As Integer
    Public Unit As Integer
    Public UnitNumberOfDO As Integer
    Public Rowposition As Integer
    Public RowFirstUnit As Boolean
    Public RowLastUnit As Boolean
    Public RowFirstScreen As Boolean
    Public RowLastScreen As Boolean
End Structure
#Region "Espec Structures"
Public Structure UnitDims
    Public Size As String
    Public Hardware As String
    Public Desc As String

    Public WindowName As String
    Public Row As Integer
    Public Unit As Integer
    Public UnitNumberOfDO As Integer
    Public Rowposition As Integer
    Public DoNum As Integer
    Public DOLocation As String
    Public RowFirstUnit As Boolean
    Public RowLastUnit As Boolean
End Structure
#End Region
#Region "Description Code"
Public Structure Struct_DescriptionGroup
    Public SortBy As Desc_Sort
    Public Indentifier_Glass As String
    Public Identifier_Unit As String
    ''' <summary>
    ''' Both arrays start as Nothing, and they are shared, not copied, when the group structure is
    ''' assigned to another variable.
    ''' </summary>
    Public DescList() As Struct_SubDescriptions
    Public DescList_Unique() As Struct_SubDescriptions
    Public Desc_Formatted As String
    ''' <summary>
    ''' Type defaults to OptionGroups.Product, its 0 member.
    ''' </summary>
    Public Type As OptionGroups
    Public Order As Integer
    Public ShowHeaderName As Boolean
    Public HeaderName As String
    Public Report_Column As Integer

    ' Indicates that the duplicate members in this group are not to be
    ' removed even on "Remove_Duplicate_Groups" basis.
    Public Do_Not_Remove_Duplicates As Boolean

    ' Indicates that the unit/object identifiers of the descriptions in
    ' this group are not to be reported. If true the identifiers are
    ' hidden. This property comes in handy when using descriptions
    ' like Made of vinyl 
    Public Do_Not_Report_Identifiers As Boolean
End Structure

Public Structure Struct_SubDescriptions
    Public Desc As String
    ''' <summary>
    ''' Location defaults to Location.Full, its 0 member.
    ''' </summary>
    Public Location As Location
    Public ID As Integer
    Public IDString As String
    ' In case of "Remove_Duplicate_Groups" basis, 
    ' this member contains the list of IDs for members that
    ' are duplicates of this member. "ID" member always
    ' represents the lowest ID value of this list of IDs.
    Public Unique_IDs As String

End Structure
Public Structure Struct_Description_Settings
    ''' <summary>
    ''' Duplicate_Removal_Method defaults to Remove_All_Duplicates, the implicit 0 member, when the
    ''' settings are created without an assignment.
    ''' </summary>
    Public Duplicate_Removal_Method As DuplicateRemovalMethod

End Structure
#End Region
#End Region
