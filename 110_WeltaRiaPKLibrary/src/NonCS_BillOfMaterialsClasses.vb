' Holds the nested data types for a bill of materials, all inside the partial
' NonCS_BillOfMaterials class. Parts and routing codes sort by their integer Order through
' CompareTo. Each has a typed ArrayList wrapper that also owns a script history list for logged
' entries. BOMRule gathers the ids, lookup details and object references of one rule: Clear resets
' its ids to -1, and SetMainProperties resets the lookup fields, so SetLookupProperties has to run
' after it. Small read-only wrappers carry objects fixed at construction, and two large enums name
' the actions and targets a history entry can record.
Option Explicit On
Option Strict Off

Imports WeltaRia
Imports ZALDETIA.Windows.Component
Imports System.Data.OleDb
Imports ZALDETIA.Data
Imports ZALDETIA.Data.ADODB
Imports ADODB
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.ExtensionMethods

Partial Public Class NonCS_BillOfMaterials
    Inherits VSAPKLibrary

#Region "BillOfMaterials Classes"

    'Instructions
    Partial Public Class BOMInstruction
        Implements IComparable
        Private sName As String
        Private sValue As String
        Private oType As CommonLibrary.InstructionTypes
        Private iOrder As Integer
        Private m_UOM As NonCS_BillOfMaterials.UnitOfMeasure
        Private m_PrecisionUOM As NonCS_BillOfMaterials.UnitOfMeasure
        Private m_Precision As Single
        Private m_RoundingDirection As CommonLibrary.GeneralMath.RoundDirection


        ''' <summary>
        ''' Builds a new instance through the parameterless constructor and copies all eight fields
        ''' one by one, so the copy matches the source field for field. Because it writes the fields
        ''' directly, no property setter runs on the copy.
        ''' </summary>
        Public Function Clone() As BOMInstruction
            Clone = New BOMInstruction
            Clone.sName = Me.sName
            Clone.sValue = Me.sValue
            Clone.oType = Me.oType
            Clone.iOrder = Me.iOrder
            Clone.m_UOM = Me.m_UOM
            Clone.m_PrecisionUOM = Me.m_PrecisionUOM
            Clone.m_Precision = Me.m_Precision
            Clone.m_RoundingDirection = Me.m_RoundingDirection
        End Function
    End Class

    ''' <summary>
    ''' A list of BOMPart entries built on ArrayList, with Overloads members that take and return
    ''' BOMPart so callers need no casts. The base members that take Object stay reachable, so an
    ''' element of another type can still be stored through them.
    ''' </summary>
    Public Class BOMPartList
        Inherits System.Collections.ArrayList
        Implements CommonLibrary.IPkScriptHistory

        ''' <summary>
        ''' Each new list starts with its own history list captioned "Part History", so
        ''' AddHistoryEntry works right after construction.
        ''' </summary>
        Public Sub New()
            m_oScriptHistory = New CommonLibrary.PkScriptHistoryList("Part History")
        End Sub

        ''' <summary>
        ''' Returns the zero-based index where the part was placed, which equals the count before
        ''' the call; e.g. adding to a list of three parts returns 3. The same instance may be added
        ''' more than once.
        ''' </summary>
        Public Overloads Function Add(ByVal value As BOMPart) As Integer
            Return MyBase.Add(value)
        End Function
        ''' <summary>
        ''' Removes only the first element that Equals the part and does nothing when none matches.
        ''' The CType just widens the argument to the base Object signature.
        ''' </summary>
        Public Overloads Sub Remove(ByVal obj As BOMPart)
            MyBase.Remove(CType(obj, Object))
        End Sub
        ''' <summary>
        ''' The index must lie in 0 to Count - 1, otherwise ArrayList raises
        ''' ArgumentOutOfRangeException. The setter replaces the element in place and leaves Count
        ''' unchanged.
        ''' </summary>
        Default Public Overloads Property Item(ByVal index As Integer) As BOMPart
            Get
                ' An element that was stored through the base Object members and is not a BOMPart
                ' raises InvalidCastException here; a Nothing element reads back as Nothing.
                Return CType(MyBase.Item(index), BOMPart)
            End Get
            Set(ByVal Value As BOMPart)
                MyBase.Item(index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Searches from the start with Equals and returns the first matching position, or -1 when
        ''' the part is absent.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal value As BOMPart) As Integer
            Return MyBase.IndexOf(CType(value, Object))
        End Function

#Region " Script History "

        ''' <summary>
        ''' Backing list for ScriptHistory, created by the constructor and replaceable through the
        ''' setter.
        ''' </summary>
        Private m_oScriptHistory As ZALDETIA.CommonLibrary.PkScriptHistoryList

        ''' <summary>
        ''' Writes to whichever list ScriptHistory holds at the moment. After the setter swaps in
        ''' another list, later entries land there and the earlier list keeps only what it already
        ''' had.
        ''' </summary>
        Public Sub AddHistoryEntry(ByVal entry As CommonLibrary.IPkScriptHistoryEntry) Implements CommonLibrary.IPkScriptHistory.AddHistoryEntry
            ScriptHistory.Add(entry)
        End Sub

        ''' <summary>
        ''' Nothing is merged at this level: the list itself is returned, the same object
        ''' ScriptHistory gives, so entries added later also show in what the caller holds.
        ''' </summary>
        Public Function GetMergedScriptHistory() As CommonLibrary.PkScriptHistoryList Implements CommonLibrary.IPkScriptHistory.GetMergedScriptHistory
            Return Me.ScriptHistory
        End Function

        ''' <summary>
        ''' Setting this replaces the whole history, and the collection drops its reference to the
        ''' previous list.
        ''' </summary>
        Public Property ScriptHistory() As CommonLibrary.PkScriptHistoryList Implements CommonLibrary.IPkScriptHistory.ScriptHistory
            Get
                Return m_oScriptHistory
            End Get
            Set(ByVal Value As CommonLibrary.PkScriptHistoryList)
                m_oScriptHistory = Value
            End Set
        End Property

#End Region


    End Class
    ''' <summary>
    ''' Plain data holder for one part with no declared constructor. Until callers set them, the
    ''' strings and Instructions start as Nothing, Value and Order as zero and both flags as False.
    ''' </summary>
    Public Class BOMPart
        Implements IComparable
        Private sName As String
        Private sID As String
        ''' <summary>
        ''' Backs Value as a Single, so it keeps about seven significant digits; e.g. 16777217 is
        ''' stored and read back as 16777216.
        ''' </summary>
        Private sValue As Single
        Private iOrder As Integer
        Private bSpecialOrder As Boolean
        Private bPurchased As Boolean
        Private sWarehouseLocation As String
        ''' <summary>
        ''' Nothing in this class creates the list, so code reading Instructions must expect Nothing
        ''' until a list is assigned.
        ''' </summary>
        Private oInstructions As BOMInstructionList

        Public Property Name() As String
            Get
                Name = sName
            End Get
            Set(ByVal Value As String)
                sName = Value
            End Set
        End Property

        Public Property ID() As String
            Get
                ID = sID
            End Get
            Set(ByVal Value As String)
                sID = Value
            End Set
        End Property

        Public Property Value() As Single
            Get
                Value = sValue
            End Get
            Set(ByVal Value As Single)
                sValue = Value
            End Set
        End Property

        Public Property Order() As Integer
            Get
                Order = iOrder
            End Get
            Set(ByVal Value As Integer)
                iOrder = Value
            End Set
        End Property
        Public Property SpecialOrder() As Boolean
            Get
                SpecialOrder = bSpecialOrder
            End Get
            Set(ByVal Value As Boolean)
                bSpecialOrder = Value
            End Set
        End Property
        Public Property Purchased() As Boolean
            Get
                Purchased = bPurchased
            End Get
            Set(ByVal Value As Boolean)
                bPurchased = Value
            End Set
        End Property
        Public Property Instructions() As BOMInstructionList
            Get
                Instructions = oInstructions
            End Get
            Set(ByVal Value As BOMInstructionList)
                oInstructions = Value
            End Set
        End Property
        Public Property WarehouseLocation() As String
            Get
                WarehouseLocation = sWarehouseLocation
            End Get
            Set(ByVal Value As String)
                sWarehouseLocation = Value
            End Set
        End Property
        ''' <summary>
        ''' Orders parts by Order alone, so ArrayList.Sort puts them in ascending Order; e.g. Order
        ''' 3 against Order 5 returns -1, and 5 against 3 returns 1. Equal Orders give 0, and so
        ''' does any argument whose runtime type is not exactly BOMPart, derived types included.
        ''' ArrayList.Sort is not stable, so parts with the same Order may come out in any relative
        ''' order.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If obj.GetType Is GetType(BOMPart) Then
                Dim Part As NonCS_BillOfMaterials.BOMPart = CType(obj, BOMPart)
                If Me.Order > Part.Order Then
                    Return 1
                ElseIf Me.Order < Part.Order Then
                    Return -1
                End If
            End If
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Typed ArrayList for routing codes that mirrors BOMPartList member for member. Only the
    ''' element type and the caption of the history list differ.
    ''' </summary>
    Public Class BOMRoutingCodeList
        Inherits System.Collections.ArrayList
        Implements CommonLibrary.IPkScriptHistory
        Public Sub New()
            ' The caption here is "Routing Code History", which keeps this list distinguishable
            ' from a part history list.
            m_oScriptHistory = New CommonLibrary.PkScriptHistoryList("Routing Code History")
        End Sub

        ''' <summary>
        ''' Returns the new element's index, equal to the count before adding.
        ''' </summary>
        Public Overloads Function Add(ByVal value As BOMRoutingCode) As Integer
            Return MyBase.Add(value)
        End Function
        Public Overloads Sub Remove(ByVal obj As BOMRoutingCode)
            MyBase.Remove(CType(obj, Object))
        End Sub
        Default Public Overloads Property Item(ByVal index As Integer) As BOMRoutingCode
            Get
                ' As in the part list, an element stored through the base Object members that is
                ' not a routing code makes this getter raise InvalidCastException.
                Return CType(MyBase.Item(index), BOMRoutingCode)
            End Get
            Set(ByVal Value As BOMRoutingCode)
                MyBase.Item(index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns -1 when no element Equals the given code.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal value As BOMRoutingCode) As Integer
            Return MyBase.IndexOf(CType(value, Object))
        End Function

#Region " Script History "

        ''' <summary>
        ''' Set only by the constructor and by the ScriptHistory setter.
        ''' </summary>
        Private m_oScriptHistory As ZALDETIA.CommonLibrary.PkScriptHistoryList

        Public Sub AddHistoryEntry(ByVal entry As CommonLibrary.IPkScriptHistoryEntry) Implements CommonLibrary.IPkScriptHistory.AddHistoryEntry
            ' Adds through the property, so a list installed with the setter receives all later
            ' entries.
            ScriptHistory.Add(entry)
        End Sub

        Public Function GetMergedScriptHistory() As CommonLibrary.PkScriptHistoryList Implements CommonLibrary.IPkScriptHistory.GetMergedScriptHistory
            ' Returns the live history list itself, not a combined copy.
            Return Me.ScriptHistory
        End Function

        Public Property ScriptHistory() As CommonLibrary.PkScriptHistoryList Implements CommonLibrary.IPkScriptHistory.ScriptHistory
            Get
                Return m_oScriptHistory
            End Get
            Set(ByVal Value As CommonLibrary.PkScriptHistoryList)
                m_oScriptHistory = Value
            End Set
        End Property

#End Region

    End Class
    ''' <summary>
    ''' Code and ID are free strings and Order is the sort key. With no declared constructor they
    ''' start as Nothing, Nothing and 0.
    ''' </summary>
    Public Class BOMRoutingCode
        Implements IComparable
        Private sCode As String
        Private sID As String
        Private iOrder As Integer

        Public Property Code() As String
            Get
                Code = sCode
            End Get
            Set(ByVal Value As String)
                sCode = Value
            End Set
        End Property

        Public Property ID() As String
            Get
                ID = sID
            End Get
            Set(ByVal Value As String)
                sID = Value
            End Set
        End Property

        Public Property Order() As Integer
            Get
                Order = iOrder
            End Get
            Set(ByVal Value As Integer)
                iOrder = Value
            End Set
        End Property
        ''' <summary>
        ''' Compares Order only, in the same way as BOMPart.CompareTo; e.g. 10 against 2 gives 1. It
        ''' returns 0 for equal Orders and for any argument that is not exactly a BOMRoutingCode,
        ''' such as a BOMPart.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If obj.GetType Is GetType(BOMRoutingCode) Then
                Dim Code As NonCS_BillOfMaterials.BOMRoutingCode = CType(obj, BOMRoutingCode)
                If Me.Order > Code.Order Then
                    Return 1
                ElseIf Me.Order < Code.Order Then
                    Return -1
                End If
            End If
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Gathers the identifiers of one rule with its lookup details and the window, grille app,
    ''' wrapping, common and mull objects kept alongside it. After Clear the integer ids read -1,
    ''' while SetMainProperties and SetLookupProperties fill omitted ids with 0. A test for an unset
    ''' id therefore depends on which path last wrote the field.
    ''' </summary>
    Public Class BOMRule
        ''' <summary>
        ''' The constructor runs Clear, so each of these integer ids starts at -1.
        ''' </summary>
        Private m_RuleID As Integer
        Private m_iAssemblyID As Integer
        Private m_iAssemblyInstID As Integer
        Private m_iPartID As Integer
        Private m_iPartInstID As Integer
        Private m_iRtCodeID As Integer
        Private m_iLookupTableID As Integer
        Private m_iLookupID As Integer
        Private m_sLookupName As String
        ''' <summary>
        ''' Object references kept with the rule. They survive Clear(False) and are dropped only by
        ''' Clear(True).
        ''' </summary>
        Private m_oWindow As AWindow
        Private m_oGrilleApp As AGrilleApp
        'Added for the Wrapping Object
        Private m_oCommon As MIREVELCommon
        Private m_oWrap As MIREVELWrapping
        Private m_oMull As Mull

        ''' <summary>
        ''' Assigns only when Equals reports a different value; either way the property then reads
        ''' back the given value, e.g. setting 5 over 5 leaves 5.
        ''' </summary>
        Public Property RuleID() As Integer
            Get
                Return m_RuleID
            End Get
            Set(ByVal Value As Integer)
                If Not m_RuleID.Equals(Value) Then
                    m_RuleID = Value
                End If
            End Set
        End Property

        Public Property AssemblyID() As Integer
            Get
                Return m_iAssemblyID
            End Get
            Set(ByVal Value As Integer)
                If Not m_iAssemblyID.Equals(Value) Then
                    m_iAssemblyID = Value
                End If
            End Set
        End Property

        Public Property AssemblyInstructionID() As Integer
            Get
                Return m_iAssemblyInstID
            End Get
            Set(ByVal Value As Integer)
                If Not m_iAssemblyInstID.Equals(Value) Then
                    m_iAssemblyInstID = Value
                End If
            End Set
        End Property

        Public Property PartID() As Integer
            Get
                Return m_iPartID
            End Get
            Set(ByVal Value As Integer)
                If Not m_iPartID.Equals(Value) Then
                    m_iPartID = Value
                End If
            End Set
        End Property

        Public Property PartInstructionID() As Integer
            Get
                Return m_iPartInstID
            End Get
            Set(ByVal Value As Integer)
                If Not m_iPartInstID.Equals(Value) Then
                    m_iPartInstID = Value
                End If
            End Set
        End Property

        Public Property RoutingCodeID() As Integer
            Get
                Return m_iRtCodeID
            End Get
            Set(ByVal Value As Integer)
                If Not m_iRtCodeID.Equals(Value) Then
                    m_iRtCodeID = Value
                End If
            End Set
        End Property

        Public Property LookupID() As Integer
            Get
                Return m_iLookupID
            End Get
            Set(ByVal Value As Integer)
                If Not m_iLookupID.Equals(Value) Then
                    m_iLookupID = Value
                End If
            End Set
        End Property

        Public Property LookupTableID() As Integer
            Get
                Return m_iLookupTableID
            End Get
            Set(ByVal Value As Integer)
                If Not m_iLookupTableID.Equals(Value) Then
                    m_iLookupTableID = Value
                End If
            End Set
        End Property

        Public Property LookupName() As String
            Get
                Return m_sLookupName
            End Get
            Set(ByVal Value As String)
                ' When the current value is Nothing the new value is always taken. Clear
                ' keeps it String.Empty, but SetLookupProperties assigns its
                ' argument as is.
                If m_sLookupName Is Nothing OrElse Not m_sLookupName.Equals(Value) Then
                    m_sLookupName = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The guard first handles a Nothing field, on which Equals cannot be called. The field
        ''' then changes exactly when it was Nothing or when the stored object's Equals returned
        ''' False for the new value.
        ''' </summary>
        Public Property Window() As AWindow
            Get
                Return m_oWindow
            End Get
            Set(ByVal Value As AWindow)
                If m_oWindow Is Nothing OrElse Not m_oWindow.Equals(Value) Then
                    m_oWindow = Value
                End If
            End Set
        End Property

        Public Property GrilleApp() As AGrilleApp
            Get
                Return m_oGrilleApp
            End Get
            Set(ByVal Value As AGrilleApp)
                If m_oGrilleApp Is Nothing OrElse Not m_oGrilleApp.Equals(Value) Then
                    m_oGrilleApp = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same guard as Window. Wrapping, Common and Mull are all set to Nothing by Clear(True).
        ''' </summary>
        Public Property Wrapping() As MIREVELWrapping
            Get
                Return m_oWrap
            End Get
            Set(value As MIREVELWrapping)
                If m_oWrap Is Nothing OrElse Not m_oWrap.Equals(value) Then
                    m_oWrap = value
                End If
            End Set

        End Property

        Public Property Common() As MIREVELCommon
            Get
                Return m_oCommon
            End Get
            Set(value As MIREVELCommon)
                If m_oCommon Is Nothing OrElse Not m_oCommon.Equals(value) Then
                    m_oCommon = value
                End If
            End Set
        End Property

        Public Property Mull() As Mull
            Get
                Return m_oMull
            End Get
            Set(value As Mull)
                If m_oMull Is Nothing OrElse Not m_oMull.Equals(value) Then
                    m_oMull = value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Starts fully reset: every id is -1, LookupName is String.Empty and every object
        ''' reference is Nothing.
        ''' </summary>
        Public Sub New()
            Clear()
        End Sub

        ''' <summary>
        ''' The parameterless form resets everything, the object references included.
        ''' </summary>
        Public Sub Clear()
            Clear(True)
        End Sub
        ''' <summary>
        ''' With ClearEverything False only the ids and LookupName are reset and the five object
        ''' references are kept. SetMainProperties uses this form, so a rule takes new ids while
        ''' keeping the same window, wrapping or mull.
        ''' </summary>
        Public Sub Clear(ByVal ClearEverything As Boolean)
            m_RuleID = -1
            m_iAssemblyID = -1
            m_iAssemblyInstID = -1
            m_iPartID = -1
            m_iPartInstID = -1
            m_iRtCodeID = -1
            m_iLookupTableID = -1
            m_iLookupID = -1
            m_sLookupName = String.Empty
            If ClearEverything Then
                m_oCommon = Nothing
                m_oGrilleApp = Nothing
                m_oWindow = Nothing
                m_oWrap = Nothing
                m_oMull = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Resets the ids and lookup fields through Clear(False), then writes the six main ids,
        ''' where omitted optional ids become 0, not -1. E.g. SetMainProperties(12, 4) leaves RuleID
        ''' 12, AssemblyID 4 and the other four main ids 0, with LookupID and LookupTableID at -1,
        ''' an empty LookupName and the object references unchanged. Because of this reset,
        ''' SetLookupProperties must come after this call, not before.
        ''' </summary>
        Public Sub SetMainProperties(ByVal RuleID As Integer, Optional ByVal AssemblyID As Integer = 0, Optional ByVal AssemblyInstructionID As Integer = 0, Optional ByVal PartID As Integer = 0, Optional ByVal PartInstructionID As Integer = 0, Optional ByVal RoutingCodeID As Integer = 0)
            Clear(False)
            m_RuleID = RuleID
            m_iAssemblyID = AssemblyID
            m_iAssemblyInstID = AssemblyInstructionID
            m_iPartID = PartID
            m_iPartInstID = PartInstructionID
            m_iRtCodeID = RoutingCodeID
        End Sub
        ''' <summary>
        ''' The same six ids under the names some scripts pass them by (their script ids), in the same order.
        ''' </summary>
        Public Sub SetMainProperties(ByVal PartNumberScript As Long, ByVal EstimatorScriptID As Long, ByVal WindowScriptId As Long, ByVal WindowScriptTypeId As Long, ByVal AssemblyScriptId As Long, ByVal AssemblyScriptTypeId As Long)
            ' Each Long is narrowed with CInt before the Integer overload runs. A value outside
            ' the Integer range, such as 3000000000, raises OverflowException, and no field
            ' changes because the conversions happen before Clear.
            SetMainProperties(CInt(PartNumberScript), CInt(EstimatorScriptID), CInt(WindowScriptId), CInt(WindowScriptTypeId), CInt(AssemblyScriptId), CInt(AssemblyScriptTypeId))
        End Sub
        ''' <summary>
        ''' The same six ids under the names other scripts pass them by (their destination ids), in the same order.
        ''' </summary>
        Public Sub SetMainProperties(ByVal iADODestTableID As Object, ByVal iADODestFieldID As Object, ByVal iRuleID As Object, ByVal iSubID As Object, ByVal iDestinationStore As Object, ByVal iCopyLocation As Object)
            ' The Object arguments go through CInt at run time: Nothing becomes 0, a numeric
            ' string such as "17" becomes 17, and a Double is rounded to even, so 2.5 gives 2. A
            ' non-numeric string raises InvalidCastException before any field changes. Unlike the
            ' Integer overload, all six arguments are required.
            SetMainProperties(CInt(iADODestTableID), CInt(iADODestFieldID), CInt(iRuleID), CInt(iSubID), CInt(iDestinationStore), CInt(iCopyLocation))
        End Sub
        ''' <summary>
        ''' Writes only the three lookup fields and leaves the main ids and object references alone.
        ''' Omitted arguments give LookupID 0, LookupTableID 0 and an empty name. A call made before
        ''' SetMainProperties is undone by that method's Clear(False).
        ''' </summary>
        Public Sub SetLookupProperties(Optional ByVal LookupID As Integer = 0, Optional ByVal LookupTableID As Integer = 0, Optional ByVal LookupName As String = "")
            m_iLookupID = LookupID
            m_iLookupTableID = LookupTableID
            m_sLookupName = LookupName
        End Sub
        ''' <summary>
        ''' The same lookup under the names some scripts pass it by: the field as the lookup id, the description as its name.
        ''' </summary>
        Public Sub SetLookupProperties(ByVal LookupTableID As Integer, ByVal LookupFieldID As Long, ByVal Description As String)
            ' Its argument order differs from the other overload: the first argument is the table,
            ' and the Long second argument becomes LookupID. E.g. SetLookupProperties(7, 42L,
            ' "Sash") stores LookupID 42 and LookupTableID 7. SetLookupProperties(7, 42, "Sash"),
            ' with an Integer second argument, binds to the Integer overload instead and stores
            ' LookupID 7 and LookupTableID 42. A LookupFieldID beyond the Integer range raises
            ' OverflowException in CInt.
            SetLookupProperties(CInt(LookupFieldID), LookupTableID, Description)
        End Sub
    End Class


#End Region

#Region " Script Parameters "

    ''' <summary>
    ''' Holds the window handed to its constructor and exposes it read-only, so a receiver cannot
    ''' replace the reference. It is the only Public class in this region; the others are Protected
    ''' and so visible only inside NonCS_BillOfMaterials and its derived classes.
    ''' </summary>
    Public Class CustomWindowBOMExclusionConditionParam
        Private m_Window As AWindow

        Public Sub New(ByVal SourceWindow As AWindow)
            m_Window = SourceWindow
        End Sub

        Public ReadOnly Property SourceWindow() As AWindow
            Get
                Return m_Window
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Carries one MIREVELCommon fixed at construction; no member changes it afterwards.
    ''' </summary>
    Protected Class CustomWrappingBOMExclusionConditionParam
        Private m_Common As MIREVELCommon

        Public Sub New(ByVal SourceCommon As MIREVELCommon)
            m_Common = SourceCommon
        End Sub

        Public ReadOnly Property SourceCommon() As MIREVELCommon
            Get
                Return m_Common
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Pairs a mull with a common object, both fixed at construction and read back through separate
    ''' properties. Either may be Nothing, as the constructor does not check them.
    ''' </summary>
    Protected Class CustomMullBOMExclusionConditionParam
        Private m_mull As Mull
        Private m_Common As MIREVELCommon

        Public Sub New(ByVal SourceMull As Mull, ByVal SourceCommon As MIREVELCommon)
            m_mull = SourceMull
            m_Common = SourceCommon
        End Sub

        Public ReadOnly Property SourceMull() As Mull
            Get
                Return m_mull
            End Get
        End Property

        Public ReadOnly Property SourceCommon() As MIREVELCommon
            Get
                Return m_Common
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps one BOMLookupRoutineAttributes read-only. It has the same shape as
    ''' CustomBOMValueParam, but the two are distinct types, so an instance of one cannot be passed
    ''' where the other is expected.
    ''' </summary>
    Protected Class CustomBOMValueConditionParam
        Private m_Attr As BOMLookupRoutineAttributes

        Public Sub New(ByVal Attr As BOMLookupRoutineAttributes)
            m_Attr = Attr
        End Sub

        Public ReadOnly Property Attributes() As BOMLookupRoutineAttributes
            Get
                Return m_Attr
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The same single read-only attribute holder as CustomBOMValueConditionParam, under its own
    ''' type.
    ''' </summary>
    Protected Class CustomBOMValueParam
        Private m_Attr As BOMLookupRoutineAttributes

        Public Sub New(ByVal Attr As BOMLookupRoutineAttributes)
            m_Attr = Attr
        End Sub

        Public ReadOnly Property Attributes() As BOMLookupRoutineAttributes
            Get
                Return m_Attr
            End Get
        End Property
    End Class

#End Region


#Region " NetClasses "

#Region " NC Variables "
    ''' <summary>
    ''' Members take the values 0, 1 and 2 in order, so an unassigned field of this type reads as
    ''' Window.
    ''' </summary>
    Private Enum CalculateBOMBaseUnitTypes

        Window
        Wrapping
        Mull
    End Enum
    ''' <summary>
    ''' Private to the class, with implicit values from DisplayName at 0 through StringValue at 3.
    ''' </summary>
    Private Enum VirtualFunctionQuestionAnswerType
        DisplayName
        BackendName
        FloatValue
        StringValue
    End Enum

#Region " Classes "

    ''' <summary>
    ''' Bundles a base unit type tag with the objects that may go with it. The constructor stores
    ''' the tag and only the references passed, leaving the others Nothing.
    ''' </summary>
    Private Class BaseUnitObject
        Public BaseUnitType As CalculateBOMBaseUnitTypes

        ''' <summary>
        ''' These are public fields, so callers may assign them after construction. mulllist is
        ''' never set by the constructor and stays Nothing until assigned.
        ''' </summary>
        Public window As AWindow
        Public common As MIREVELCommon
        Public mull As Mull
        Public mulllist As MullList

        ''' <summary>
        ''' The tag is not checked against the references given; e.g. New
        ''' BaseUnitObject(CalculateBOMBaseUnitTypes.Mull) yields a Mull tag with all three
        ''' references Nothing.
        ''' </summary>
        Public Sub New(ByVal BaseUnitType As CalculateBOMBaseUnitTypes, Optional ByVal window As AWindow = Nothing, Optional ByVal common As MIREVELCommon = Nothing, Optional ByVal mull As Mull = Nothing)
            Me.BaseUnitType = BaseUnitType
            Me.window = window
            Me.common = common
            Me.mull = mull

        End Sub
    End Class
#End Region

#End Region


    ''' <summary>
    ''' Underlying values follow declaration order: NoAction is 0, SetValue 1 and so on to Show at
    ''' 9, and [_New] continues at 10. Inserting or reordering a member shifts every later value, so
    ''' numbers already stored for these actions would decode to different names. Adding at the end
    ''' keeps them.
    ''' </summary>
    Public Enum BomHistoryActions
        NoAction
        SetValue
        Multiply
        Divide
        Add
        Subtract
        Suffix
        Prefix
        Hide
        Show
        ' The further names the generated scripts (145) log under, which this enum did not hold
        [_New]
        [A_Changed]
        [A_Concatenated]
        [A_to]
        [AcceptedByFilter]
        [Action]
        [ActionA]
        [ActionAdd]
        [ActionAppend]
        [ActionChangeAppend]
        [ActionConcatenate]
        [ActionG]
        [ActionIsAddValue]
        [ActionIsValue]
        [ActionStandardValue]
        [Add_BOM_Record]
        [Add_Item]
        [ADD_PART]
        [Add_To]
        [ADD_TO_BOM]
        [ADD_TO_BOM_VALUE]
        [Add_Value_To]
        [AddCharacters]
        [AddCharactersToExistingInstruction]
        [AddDimension]
        [Added]
        [AddedPart]
        [AddedPrefix]
        [AddedString]
        [AddedSuffix]
        [AddedTo]
        [ADDEND]
        [AddHistoryText]
        [Adding_Value_Before]
        [AddInstruction]
        [AddInstructionFilterRule]
        [Addition]
        [AddOnly]
        [AddOrSet]
        [AddPart]
        [AddPartID]
        [AddPartIDCode]
        [AddPrefix]
        [AddRight]
        [AddRule]
        [Adds]
        [Addstandard]
        [AddStandardValue]
        [AddSubtractFrom]
        [AddSubtractTo]
        [AddSuffix]
        [AddText]
        [AddTo]
        [AddToAssembly]
        [AddToAttributeValue]
        [AddToBOM]
        [AddToCalcValue]
        [AddToEnd]
        [AddToFront]
        [AddToInstruction]
        [AddToInstructionValue]
        [AddToResult]
        [AddToString]
        [AddToValue]
        [AddValue]
        [AddValueFromRule]
        [AddWin]
        ''' <summary>
        ''' The brackets are required where a reserved word such as AndAlso, Call, Default, Get,
        ''' Inherits or Set is used as a member name; elsewhere they change nothing.
        ''' </summary>
        [AndAlso]
        [APPEND]
        [Append_Delim_Value]
        [APPEND_STD_VALUE]
        [Append_Target]
        [AppendAfter]
        [AppendData]
        [APPENDED]
        [AppendedStringValue]
        [AppendedValue]
        [appender]
        [AppendPartIDValue]
        [AppendPartNumber]
        [AppendRetVal]
        [Appends]
        [AppendStandardPartNumber]
        [AppendStandardValue]
        [AppendStandardValueToPartNumber]
        [AppendTextAtEnd]
        [AppendTextValue]
        [AppendToBillOfMaterials]
        [AppendToEnd]
        [AppendToInstruction]
        [AppendToInstructionValue]
        [AppendToIntradelimitedList]
        [AppendValue]
        [AppendValueFromRule]
        [AppendWithDelimiter]
        [AppendWithoutLeadingSpace]
        [Apply]
        [ApplyingInstructionBooleanComparisonResult]
        [ApplyStandardValue]
        [Arithmetic]
        [ArithmeticSubtract]
        [armAdd]
        [armCopy]
        [armSubtract]
        [Assemble]
        [Assembly]
        [Assembly_Hide_Win]
        [AssemblyAdd]
        [AssemblyFilteredIn]
        [AssemblyFilteredOut]
        [AssemblyFilterFailed]
        [AssemblyFilterIncluded]
        [AssemblyFilterRule]
        [AssemblyForced]
        [Assign]
        [Assign_new_value_to]
        [Assigned]
        [AssignedValue]
        [Assignment]
        [Assignment_heading]
        [AssignStandardValue]
        [AssignValue]
        [Attached_Standard_Value_To_Value]
        [aValueAdded]
        [aValueAppended]
        [aValueMultipliedBy]
        [aValueSet]
        [aValueSubtractedFrom]
        [baAdded]
        [baAppended]
        [BHA_1_Replace]
        [BHA_2_Multiply]
        [BHA_3_Divide]
        [BHA_4_Add]
        [BHA_5_Subtract]
        [bhaAdd]
        [bhaAddNumbers]
        [bhaBothAdd]
        [bhaChanged]
        [bhaConcatenate]
        [bhaCreateString]
        [bhaGetFloatQuestionValue]
        [bhaIncrement]
        [bhaReplace]
        [bhaSet]
        [bhaSetValue]
        [bhaStandard]
        [bhaStandardValueAssigned]
        [bhaSubtractFrom]
        [bhaSubtractNumbers]
        [BOM_GetValue]
        [BOM_LookupTable]
        [BomArithmeticModifyAction]
        [BomFiltering]
        [BomFilterInstructDisplay]
        [BomFilterInstructExecute]
        [bomhisHardValue]
        [bomhisSetValue]
        [BomHistory_Get]
        [BomLookupModifyAction]
        [BomSetAction]
        [BOMValueSet]
        [Builder]
        [Calc]
        [Calculate]
        [Calculated]
        [CalculatedDeterminateValue]
        [CalculatedValue]
        [Call]
        [CATRULE]
        [Change]
        [CHANGE_TO]
        [Changed]
        [Clear]
        [ClearCheck]
        [CodeValue]
        [ColonDelimit]
        [Comment]
        [CommittedAdded]
        [Compute]
        [Concat]
        [Concatenate]
        [Concatenate_left]
        [Concatenated]
        [ConcatenateValueDimensionedInstructionValue]
        [ConcatenateValuePrefix]
        [ConcatenateWithExistingValue]
        [Concatenating_Value]
        [Concatenation]
        [ConcatenationRule]
        [ConditionalException]
        [ConditionalInclusion]
        [Constant]
        [ConstantAdded]
        [ConstantConcatenated]
        [CouldNotIncludeA]
        [Create]
        [CREATE_NEW_BOM_RULE]
        [CREATE_VARIABLE_VALUE]
        [Create_WO_Op]
        [Created]
        [CreateStandardPartNumber]
        [CreateTextValue]
        [CustomFunction]
        [CustomFunctionCondition]
        [CustomFunctionNoFilter]
        [D_by]
        [DECREASE]
        [DecreaseByValue]
        [Decreasestandard]
        [Default]
        [DefaultMaterialLookup]
        [DefaultValue]
        [Define]
        [Delete]
        [Deleted]
        [Descend]
        [Determination]
        [Divide_By]
        [DivideBy]
        [DivideByOpen]
        [DivideByValue]
        [DivideCurrentInstructionBy]
        [Divided]
        [DivideValue]
        [Divisor]
        [Do_not_include_modified_for_part_in_assembly]
        [Do_Not_Install_in_instruction]
        [DoNotInsert]
        [eAccumulate]
        [eAdd]
        [eAddition]
        [eAddToBOMValue]
        [eAddToExistingValue]
        [eAddToRight]
        [eAppendString]
        [eAppendToBOMValue]
        [eAssign]
        [eDetermineValue]
        [Edit]
        [eExcluded]
        [eIncluded]
        [eLookup]
        [eLookupTableRule]
        [ELSE_ASSIGN_VALUE]
        [EmitText]
        [eMultiplyBOMValueBy]
        [EnterData]
        [eQualifierRule]
        [eReturnBOMValueCommand]
        [eSet]
        [eSetValue]
        [eSubractFromExistingValue]
        [eSubtract]
        [eSubtractToRight]
        [eSVR]
        [Evaluate]
        [Evaluated]
        [eValue]
        [eWriteString]
        [Exclude]
        [ExcludeAssemblyOrInstruction]
        [ExcludeByFilter]
        [ExcludeByRoutingCodeType]
        [Excluded]
        [ExcludedByCustomCode]
        [ExcludedByFilter]
        [ExcludedFromAutoAdd]
        [ExcludeFilterRule]
        [ExcludeFromBOM]
        [Excluding]
        [Exclusion]
        [Exclusions]
        [EXPAND]
        [faAddFromItem]
        [faSubParameters]
        [faSubstituteItem]
        [faSubtractFromItem]
        [Filter]
        [Filter_Allow]
        [Filter_Deny]
        [FilterAccept]
        [FilterApplicability]
        [FilterAssemblyOut]
        [Filtered]
        [FILTERED_IN]
        [FILTERED_OUT]
        [FilteredBOMRule]
        [FilteredOut]
        [FilterExcluded]
        [FilterFailure]
        [FilterIncluded]
        [Filtering]
        [FilteringCondition]
        [FilteringRemoved]
        [FilterProduct]
        [FilterReinstate]
        [FilterReject]
        [FilterRule]
        [FilterRuleAppliedExcludedPart]
        [FilterRuleAppliedIncludedPart]
        [FilterRuleExcluded]
        [FilterRuleIncluded]
        [FinalValue]
        [FIXED]
        [Fixed_Value]
        [FixedLength]
        [Force]
        [ForceValue]
        [Format_Target]
        [Formatted]
        [Found]
        [FoundRule]
        [FreeformAppend]
        [FromRuleValue]
        [FunctionCall]
        [FunctionStringBuilderAppend]
        [GenerateBOM]
        [Get]
        [get_]
        [GetDimensionValue]
        [GetLookupValueFromSpreadsheet]
        [GetOtherAssemblyInstructionValue]
        [GetOtherAssemblyInstructValue]
        [GetSomeValue]
        [GetValue]
        [GetWindowDimensionValue]
        [GetWindowQuestionFloatValue]
        [GLOBALVALUE]
        [HA_StandardValue]
        [HA_ValueAppended]
        [HistoryActionSet]
        [HistorySubFromSet]
        [HorizontalConcatenation]
        [ImportedQuestionValue]
        [Include]
        [INCLUDE_VALUE]
        [Included]
        [Included_Backfill]
        [IncludedByCustomCode]
        [IncludeFilterRule]
        [IncludeInBOM]
        [IncludeProduct]
        [Including]
        [Inclusion]
        [INCREASE]
        [IncreaseByValue]
        [Info]
        [Inherits]
        [Init]
        [Inited]
        [Initialize]
        [Initialized]
        [Insert]
        [Insert_assembly_for_window]
        [Insert_Item]
        [InsertArray]
        [INSERTED]
        [InsertStandardValue]
        [InsertTextAtFront]
        [InsertValue]
        [Install_in_instruction]
        [Instruction]
        [InstructionRule]
        [InstructionSelected]
        [IsAppendedTo]
        [IsExtendedDefinitionComponent]
        [IsSetToValue]
        [IsSubtractedFromValue]
        [laiAdd]
        [laiCondition]
        [laiDivide]
        [laiSubtract]
        [Load]
        [LoadValue]
        [LOOKUP]
        [LookupOtherAssembly]
        [LookupTable]
        [M_by]
        [Material]
        [MatWasAddedBecauseFilter]
        [MatWasOmittedBecauseFilter]
        [Merge]
        [MiscInfo]
        [modified]
        [ModifiedFilteredOutAssembly]
        [ModifiedPart]
        [ModifiedValue]
        [Modify]
        [Move]
        [Moved]
        [Mult]
        [MULTIPLY_BY]
        [MultiplyBy]
        [MultiplyValue]
        [Natural]
        [New_Or_Changed_Instruction_Value]
        [NewRuleValue_ADD]
        [NewRuleValue_OTHER]
        [NewString]
        [NewValueStarted]
        [NoFiltering]
        [NoFunction]
        [NotApplied]
        [NotFiltered]
        [NotFilteredBOMRuleOverride]
        [Opencode]
        [OperationRule]
        [othCheckSetValue]
        [Output]
        [OverRide]
        [Overwrite]
        [OverwriteValue]
        [PartAddedFirst]
        [PartAppended]
        [PartBuilderRule]
        [PartFilterRuleFalied]
        [PartIdentifierAppend]
        [PartIDValueApplied]
        [Pass]
        [PrefixAssigned]
        [PrefixStandardValue]
        [Prepend]
        [Preprend]
        [Present]
        [Processed]
        [Property_False]
        [Property_True]
        [Put]
        [QueryOtherAssemblyInstruction]
        [Question]
        [QuestionDefaultAnswer]
        [QuestionValueActivity]
        [RC]
        [Read]
        [ReadValue]
        [Reevaluate]
        [Reference]
        [Reference_Resource]
        [RejectedByFilter]
        [Remove]
        [Remove_BOM_Records]
        [Removed]
        [RemoveFromInstructionValue]
        [RemoveInstruction]
        [RemoveValue]
        [RemoveValueRuleType]
        [REPLACE]
        [ReplaceAll]
        [Replaced]
        [ReplaceEntire]
        [ReplaceExistingValue]
        [Replacement]
        [replacer]
        [Replaces]
        [ReplaceText]
        [ReplaceValue]
        [ReplaceValueInInstruction]
        [Reset]
        [Result]
        [ResultSet]
        [Retrieve]
        [RetrieveInstruction]
        [Rule]
        [RuleReturnValue]
        [RuleValueActivity]
        [RuleValueToWM]
        [SavePartIDValue]
        [ScriptSetsValue]
        [ScriptVariable]
        [SectionValue]
        [SelectValue]
        [Set]
        [Set_]
        [SET_DEFAULT]
        [Set_Item]
        [Set_Text]
        [Set_Value]
        [SET_VALUE_RULE]
        [SetBomValue]
        [SetCalcValue]
        [SetInstructionTo]
        [SetMultiples]
        [SetObservedProp]
        [SetOriginalValue]
        [SetPartID]
        [SetPartIDValue]
        [SetPartNumber]
        [Sets_To]
        [SetStandardValue]
        [Setting]
        [Setting_Value]
        [SetTo]
        [SetToFunctionValue]
        [SetValueRuleType]
        [SetValueStandardValue]
        [SetValueTo]
        [SetValueToAttribute]
        [SetVariableOrPropertyValue]
        [SimpleLookup]
        [SimpleMove]
        [SingleValueSuccess]
        [Skipped]
        [StandaloneValue]
        [STANDARD_VALUE_RULE]
        [StandardPartID]
        [StandardRule]
        [STANDARDVALUE]
        [StandardValueLookup]
        [StandardValueRule]
        [StartPartNumber]
        [Std_Value]
        [Stored]
        [SubTotal]
        [SubtotalAdd]
        [SubtotalDivide]
        [SubtotalMultiply]
        [SubtotalSubtract]
        [Subtract_CurrentInstruction_By]
        [Subtract_From]
        [SUBTRACT_FROM_BOM_VALUE]
        [Subtract_From_Value]
        [SubtractAttributeValue]
        [SubtractDimension]
        [Subtracted]
        [SubtractFrom]
        [SubtractFromInstructionValue]
        [SubtractFromValue]
        [Subtraction]
        [SubtractLiteralValueFromWindowSize]
        [SubtractRuleValue]
        [Subtracts]
        [SubtractStandardValue]
        [SubtractValue]
        [SuppressInstruction]
        [T_to]
        [TransferRuleAppend]
        [TransformAndAppend]
        [TransformedActioin]
        [UDBAFP]
        [UPDATE]
        [UPDATE_PART]
        [UpdateAppend]
        [Updated]
        [UpdateQuantity]
        [UpdateValue]
        [Upsert]
        [Use]
        [UseByDefault]
        [Used]
        [USING_STD_VALUE]
        [V_Header_Value]
        [Value]
        [VALUE_DIVIDE_BY]
        [Value_Divided_By]
        [Value_Multiplied_By]
        [VALUE_MULTIPLY_BY]
        [VALUE_NO_OPERATION]
        [VALUE_REMOVE_FROM]
        [Value_Rule_Calc]
        [Value_Set]
        [ValueAssigned]
        [ValueConcatenate]
        [ValueConstant]
        [ValueDefault]
        [ValueDetermined]
        [ValuedRule]
        [ValueHardCoded]
        [ValueLiteralAppend]
        [ValueLiteralSet]
        [ValueLookupTable]
        [ValueMultiplied]
        [ValueObtainedFromRule]
        [VALUERULE]
        [ValueSet]
        [ValueSetByManufacturer]
        [Variable_Value_Changed]
        [Variable_Value_Set]
        [VirtualFunction]
        [VirtualFunctionCall]
        [WasFilteredOutByFilteringScript]
        [WindowFilterRuleExcludedGeneratedBom]
        [Write]
        [wrote_to]
        ''' <summary>
        ''' Last member, so it holds the largest value here, and a name appended after it takes the
        ''' next value.
        ''' </summary>
        [Equals]
    End Enum

    ''' <summary>
    ''' The rule section the generated scripts name for quantity takeoff rules (QTO); declared nowhere else.
    ''' </summary>
    Public Enum BOMRuleSection
        ''' <summary>
        ''' As the only member, QTO has value 0 and is also what any unassigned BOMRuleSection field
        ''' holds.
        ''' </summary>
        QTO
    End Enum

    ''' <summary>
    ''' NoTarget is 0 and so on through WarehouseLocation at 7, and [ActionOnSourceMAterial]
    ''' continues at 8. As with BomHistoryActions, appending keeps stored numbers valid, while
    ''' inserting shifts them.
    ''' </summary>
    Public Enum BomHistoryTargets
        NoTarget
        Assembly
        Instruction
        Part
        PartInstruction
        PartCode
        RoutingCode
        WarehouseLocation
        ' The further names the generated scripts (145) log under, which this enum did not hold
        [ActionOnSourceMAterial]
        [Adder]
        [aDimension]
        [Any]
        [Argument]
        [armAssemblyInstruction]
        [Assemblies]
        [ASSEMBLY_VARIABLE]
        [AssemblyFilter]
        [AssemblyHeaderPartComponentInsert_ItemCodePart]
        [AssemblyHeight]
        [AssemblyInstruction]
        [AssemblyPart]
        [AssemblyPartInstruction]
        [AssemblySelection]
        [AssignedValue]
        [Attribute]
        [AttributeData]
        [BHT_3_BOMQuantity]
        [bhtInstructionText]
        [bhtInstructionValue]
        [bhtPart]
        [bhtValue]
        [bhtWindow]
        [BillOfMaterialRecord]
        [BODY_PART]
        [BOM]
        [BOM_Assembly_Instruction_]
        [boMaterials]
        [BOMCustAnswer]
        [BomFilterTargetOption]
        [BomHisPartIDValue]
        [BomIDNumber]
        [BOMInstance]
        [BOMInstruction]
        [BomInstructionValue]
        [BOMItemList]
        [BomMaterialsList]
        [BOMPart]
        [BOMRecord]
        [BOMStandardValue]
        [BOMString]
        [BomText]
        [BomUnitType]
        [BOMValue]
        [BomWindow]
        [btInstruction]
        [CalculatedValue]
        [Catalog]
        [CatalogBOM]
        [Code]
        [CodeValuePartIDItems]
        [Comp_Dim_Field]
        [COMP_RULES]
        [Compares]
        [Component]
        [ComponentInstruction]
        [ComponentSequence]
        [Count]
        [CriteriaResult]
        [CurrentAssembly]
        [CurrentFilter]
        [CurrentInstruction]
        [CurrentInstructionValue]
        [CurrentValue]
        [CurrentWindow]
        [CustId]
        [CutList]
        [Dataservice]
        [DefaultValue]
        [Description]
        [eAssemblyInstruction]
        [eDetermineValue]
        [eMacroAttribute]
        [Entire]
        [Entry]
        [ePart]
        [ePartID]
        [ePartNumber]
        [eQuantity]
        [eQuestion]
        [Estimating_Instructions]
        [eString]
        [EvaluatedValue]
        [eWindowTarget]
        [Exception]
        [Exclude]
        [Exterior]
        [FabricationPart]
        [FilterRule]
        [Final_Value]
        [FinalValue]
        [Finish]
        [Formula]
        [FormulasBuilder]
        [FormulaString]
        [GeneratedBomComponent]
        [Glass]
        [Glazing]
        [HardwareID]
        [HiddenInReportAndTakeOff]
        [HistoryTargetAttributeValue]
        [HT_PartID]
        [Importer]
        [INSTRUCTION_ATTRIBUTE]
        [Instruction_Entry]
        [Instruction_Value]
        [InstructionOutput]
        [InstructionResult]
        [InstructionRuleResult]
        [Instructions]
        [Instructions_Table]
        [InstructionValue]
        [IntermediateRuleResult]
        [Involved]
        [ITEM]
        [iValue]
        [Label]
        [Labor]
        [laiParameter]
        [LastLogEntry]
        [LengthAdditionalValue]
        [Line]
        [LineItem]
        [LineItemQuantity]
        [LocalValue]
        [Location]
        [MainString]
        [MainValue]
        [ManufacturingProperty]
        [ManufacturingWidth]
        [Material]
        [MaterialCut]
        [MaterialListPart]
        [mulls]
        [MultiplierQuantityFormula]
        [MyPart]
        [Name]
        [None]
        [NormalInstructionValue]
        [NoteSet]
        [Numeric]
        [NumericOrString]
        [Operand]
        ''' <summary>
        ''' OPTION, Return and String are reserved words and need their brackets here.
        ''' </summary>
        [OPTION]
        [Other]
        [Parameter]
        [PART_ID]
        [PART_QUANTITY]
        [Part_Value]
        [PartAssyGroup]
        [PartAttribute]
        [PartBom]
        [PartDetail]
        [PartID]
        [PartIDString]
        [PartIDValue]
        [PartInstruction_Value]
        [PartInstructionText]
        [PartList]
        [PartNum]
        [PARTNUMBER]
        [PartNumberOnly]
        [PartNumberPart]
        [PartNumberSegment]
        [PartPhysicalPartNumber]
        [PartPrice]
        [PartQty]
        [PartQuantity]
        [PartQuantityValue]
        [PartRecord]
        [parts]
        [PartsListValue]
        [PartSubcategory]
        [PartValue]
        [PKValue]
        [Product]
        [ProductAssemblyString]
        [pt_PartIDValue]
        [QUANTITY]
        [QuestionDefaultAnswer]
        [QuestionValue]
        [RawValue]
        [Remake]
        [Remove]
        [Result]
        [ResultValue]
        [Return]
        [ReturnCode]
        [ReturnCodeValue]
        [ReturnTo]
        [ReturnValue]
        [Routing]
        [RULE]
        [RULEEVAL]
        [RulePart]
        [RuleReturnValue]
        [RuleValue]
        [RuleVariableValue]
        [RunningValue]
        [rvalue]
        [Save]
        [Screen]
        [ScriptValue]
        [Seals]
        [SectionValue]
        [Sequence]
        [ShortID]
        [SingleCopy]
        [SmartCode]
        [SourceInstruction]
        [StandaloneValue]
        [Standard]
        [StandardValue]
        [Std_Length]
        [String]
        [StringTarget]
        [SubAssembly]
        [SubComponent]
        [SubstitutePart]
        [Subtotal]
        [Subunit]
        [Suffix]
        [SystemPart]
        [Target_Instruction]
        [Target_Value]
        [TargetB]
        [TargetIsInstructionValue]
        [TargetPartId]
        [TestingNotes]
        [Text]
        [ThisPart]
        [ToBomIni]
        [Transaction]
        [UI]
        [Undefined]
        [UnevaluatedBOMValue]
        [V_W_P_Element]
        [Val]
        [VALUE]
        [ValueAddedColumn]
        [ValueofPart]
        [ValueText]
        [Variable]
        [VisibleInBOM]
        [Width]
        [Window]
        [WindowAttribute]
        [WindowBOM]
        [WindowInstruction]
        [WindowInstWindowValue]
        [WindowPartID]
        [WindowPartIDValue]
        [WindowPartInstructionValue]
        [WindowPartOptionValue]
        [WindowPath]
        [WindowRowInstruction]
        [Windows]
        [WindowsDoorsandComponent]
        [WindowStandardFilteredOut]
        [WindowValue]
        [WorkingValue]
        ''' <summary>
        ''' Last member; ToString on it yields XMLFile, without brackets.
        ''' </summary>
        [XMLFile]
    End Enum

#End Region

End Class
