' Gathers the nested support types of the parametric class. These are the event-argument classes
' and matching delegate types for dimension, question, drawing and other syncing, recalculation,
' validation and drawing-info requests, plus small structures, an enum and a private helper. It
' also holds trace helpers that turn offset sets, panel calculation specs and vectors into
' readable strings, and the lookup of clipper scale data. The sync argument classes derive from
' SyncEventArgs, which supplies a shared Handled flag. Each "Determining" variant adds a
' SyncRequired flag on top of its plain sync class.
Option Strict On

Imports WeltaRia.Data

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP

#Region "GetClipperInfoFunction"
    ''' <summary>
    ''' Signature for a replaceable source of clipper scale data; GetClipperScaleInfo passes the
    ''' parametric that needs the data as the only argument.
    ''' </summary>
    Public Delegate Function GetClipperInfoCallbak(ByVal adp As AAdvacnedDrawingParametric) As WeltaRia.PKLibrary.PkGeometry.ClipperScaleData

    ''' <summary>
    ''' A configured callback takes precedence, and its result is returned as-is, even if Nothing.
    ''' Only when no callback is set is the data built from this parametric's own GetDataAccess
    ''' result.
    ''' </summary>
    Private Function GetClipperScaleInfo() As PKLibrary.PkGeometry.ClipperScaleData
        If GetClipperInfoFunction IsNot Nothing Then
            Return GetClipperInfoFunction(Me)
        Else
            Dim cd As New PKLibrary.PkGeometry.ClipperScaleData(GetDataAccess)
            Return cd
        End If
    End Function
#End Region

#Region "Trace Dumping Info"
    ''' <summary>
    ''' Rounds each offset to four decimals, so a TopOffset of 0.123456 is shown as 0.1235.
    ''' FromWhere comes first as a label, followed by the values in top, bottom, left, right order.
    ''' A missing offset set yields the label followed by " Null".
    ''' </summary>
    Public Function FENMEROTrace_ReportInfo_Offsets(ByVal oOffsets As OffsetSettings, ByVal FromWhere As String) As String
        If oOffsets Is Nothing Then
            Return FromWhere & " Null"
        End If
        Dim sRet As String = FromWhere & ", Top Offset='{0}' Bottom='{1}' Left='{2}' Right='{3}' "
        Return String.Format(sRet, Math.Round(oOffsets.TopOffset, 4), Math.Round(oOffsets.BottomOffset, 4), Math.Round(oOffsets.LeftSideOffset, 4), Math.Round(oOffsets.RightSideOffset, 4))
    End Function
    ''' <summary>
    ''' Builds a multi-line report: the label line, then one tab-indented line per offset set.
    ''' Prefit offsets come first, then every beading detail entry, then every raised panel entry,
    ''' each labelled with its key, e.g. "RaisedPanelOffsets(2)". Entries follow the dictionaries'
    ''' key enumeration order. A missing dictionary adds no lines, while a missing prefit set still
    ''' adds a "PanelPrefitOffsets Null" line.
    ''' </summary>
    Public Function FENMEROTrace_ReportInfo_StileAndRailWoodPanelCalculationSpecifications(ByVal oCalc As StileAndRailWoodPanelCalculationSpecifications, ByVal FromWhere As String) As String
        If oCalc Is Nothing Then
            Return FromWhere & " Null"
        End If
        Dim sRet As String = FromWhere & ", CalcSpecs: "

        sRet &= vbCrLf & vbTab & FENMEROTrace_ReportInfo_Offsets(oCalc.PanelPrefitOffsets, "PanelPrefitOffsets")
        ' Declared outside the loops because For Each reuses them as loop variables; under Option
        ' Strict On the dictionary keys must be Integer-compatible without narrowing.
        Dim iRP As Integer
        Dim iBD As Integer
        If oCalc.BeadingDetailOffsets IsNot Nothing Then
            For Each iBD In oCalc.BeadingDetailOffsets.Keys
                sRet &= vbCrLf & vbTab & FENMEROTrace_ReportInfo_Offsets(oCalc.BeadingDetailOffsets.Item(iBD), "BeadingDetailOffsets(" & iBD & ")")
            Next
        End If
        If oCalc.RaisedPanelOffsets IsNot Nothing Then
            For Each iRP In oCalc.RaisedPanelOffsets.Keys
                sRet &= vbCrLf & vbTab & FENMEROTrace_ReportInfo_Offsets(oCalc.RaisedPanelOffsets.Item(iRP), "RaisedPanelOffsets(" & iRP & ")")
            Next
        End If
        Return sRet
    End Function
    ''' <summary>
    ''' Reports the magnitude as Length, rounded to four decimals like the components. Unlike the
    ''' other helpers it takes no label and returns just "Null" for a missing vector.
    ''' </summary>
    Public Function FENMEROTrace_ReportInfo_VectorComponent(ByVal oVector As VectorComponent) As String
        If oVector Is Nothing Then
            Return "Null"
        End If
        Dim sRet As String = "XComponent={0}, YComponent={1}, Length={2}"
        Return String.Format(sRet, Math.Round(oVector.XComponent, 4), Math.Round(oVector.YComponent, 4), Math.Round(oVector.Magnitude, 4))
    End Function
#End Region

#Region "Event Args"
    ''' <summary>
    ''' The name starts as an empty string, so an instance built with the parameterless constructor
    ''' reports "" rather than Nothing.
    ''' </summary>
    Public Class DimensionChangedEventArgs
        Inherits EventArgs

        Private sDimensionName As String = ""

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor, then sets the name through the property.
        ''' </summary>
        Public Sub New(ByVal NewDimensionName As String)
            Me.New()
            DimensionName = NewDimensionName
        End Sub

        Public Property DimensionName() As String
            Get
                Return sDimensionName
            End Get
            Set(ByVal value As String)
                sDimensionName = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Serves both added and removed notifications, as the delegates below show. Parent and new
    ''' parametric are fixed at construction because their setters are protected. Handled is public
    ''' so a handler can mark the event as dealt with; it starts False.
    ''' </summary>
    Public Class SubParametricAddedEventArgs
        Inherits EventArgs

        Private oParentParametric As AAdvacnedDrawingParametric = Nothing
        Private oNewParametric As AAdvacnedDrawingParametric = Nothing
        Private bHandled As Boolean = False

        Public Sub New(ByVal NewParentParametric As AAdvacnedDrawingParametric, ByVal NewNewParametric As AAdvacnedDrawingParametric)
            NewParametric = NewNewParametric
            ParentParametric = NewParentParametric
        End Sub

        Public Property ParentParametric() As AAdvacnedDrawingParametric
            Get
                Return oParentParametric
            End Get
            Protected Set(ByVal value As AAdvacnedDrawingParametric)
                oParentParametric = value
            End Set
        End Property

        Public Property NewParametric() As AAdvacnedDrawingParametric
            Get
                Return oNewParametric
            End Get
            Protected Set(ByVal value As AAdvacnedDrawingParametric)
                oNewParametric = value
            End Set
        End Property

        Public Property Handled() As Boolean
            Get
                Return bHandled
            End Get
            Set(ByVal value As Boolean)
                bHandled = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds the requesting parametric and the measurement types it wants. The two-argument
    ''' constructor sets RequestedProperties to an empty array, so only the three-argument form can
    ''' leave it Nothing. Arrays are stored by reference rather than copied, so later changes to
    ''' them are visible on both sides.
    ''' </summary>
    Public Class DefaultPropertyRequestedEventArgs
        Inherits EventArgs

        Private m_Requestor As AAdvacnedDrawingParametric
        Private m_lRequestedDimensions As ExtendedMeasurementTypes()
        Private m_lRequestedProperties As String()

        Public Sub New(ByVal Requestor As AAdvacnedDrawingParametric, ByVal RequestedDimensions As ExtendedMeasurementTypes())
            m_Requestor = Requestor
            m_lRequestedDimensions = RequestedDimensions
            m_lRequestedProperties = New String() {}
        End Sub

        Public Sub New(ByVal Requestor As AAdvacnedDrawingParametric, ByVal RequestedDimensions As ExtendedMeasurementTypes(), ByVal RequestedProperties As String())
            m_Requestor = Requestor
            m_lRequestedDimensions = RequestedDimensions
            m_lRequestedProperties = RequestedProperties
        End Sub

        Public ReadOnly Property RequestingParametric() As AAdvacnedDrawingParametric
            Get
                Return m_Requestor
            End Get
        End Property

        Public ReadOnly Property RequestedDimensions() As ExtendedMeasurementTypes()
            Get
                Return m_lRequestedDimensions
            End Get
        End Property

        Public ReadOnly Property RequestedProperties() As String()
            Get
                Return m_lRequestedProperties
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carries the reason for a sync-to-window request. The reason starts at NotSpecified and the
    ''' details structure at its default value; the constructor replaces both.
    ''' </summary>
    Public Class SyncToWindowRequestedEventArgs
        Inherits EventArgs

        Private oRequestReason As SyncToWindowRequestReasons = SyncToWindowRequestReasons.NotSpecified
        Private oRecalculatedReasonDetails As RecalculatedRequestReasonDetails = Nothing

        Public Sub New(ByVal NewRequestReason As SyncToWindowRequestReasons, ByVal NewRecalculatedReasonDetails As RecalculatedRequestReasonDetails)
            RequestReason = NewRequestReason
            RecalculatedReasonDetails = NewRecalculatedReasonDetails
        End Sub

        Public Property RequestReason() As SyncToWindowRequestReasons
            Get
                Return oRequestReason
            End Get
            Protected Set(ByVal value As SyncToWindowRequestReasons)
                ' Here and in the other guarded setters below, the inequality check only skips a
                ' redundant write; the outcome matches a plain assignment.
                If oRequestReason <> value Then
                    oRequestReason = value
                End If
            End Set
        End Property

        Public Property RecalculatedReasonDetails() As RecalculatedRequestReasonDetails
            Get
                Return oRecalculatedReasonDetails
            End Get
            Protected Set(ByVal value As RecalculatedRequestReasonDetails)
                oRecalculatedReasonDetails = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Exposes the same three values as the RecalculatedRequestReasonDetails structure, but as
    ''' properties only the constructor or a derived class can set.
    ''' </summary>
    Public Class RecalculatedEventArgs
        Inherits EventArgs

        Private oRecalculationSource As AAdvacnedDrawingParametric = Nothing
        Private oLastRecalculationSource As AAdvacnedDrawingParametric = Nothing
        ''' <summary>
        ''' Unknown is only the field default; the constructor always overwrites it with its
        ''' argument.
        ''' </summary>
        Private oRecalculationDirection As RecalculationDirections = RecalculationDirections.Unknown

        Public Sub New(ByVal NewRecalculationSource As AAdvacnedDrawingParametric, ByVal NewLastRecalculationSource As AAdvacnedDrawingParametric, ByVal NewRecalculationDirection As RecalculationDirections)
            RecalculationSource = NewRecalculationSource
            LastRecalculationSource = NewLastRecalculationSource
            RecalculationDirection = NewRecalculationDirection
        End Sub

        Public Property RecalculationSource() As AAdvacnedDrawingParametric
            Get
                Return oRecalculationSource
            End Get
            Protected Set(ByVal value As AAdvacnedDrawingParametric)
                ' IsNot compares references, so a different object with equal content still
                ' replaces the stored one.
                If oRecalculationSource IsNot value Then
                    oRecalculationSource = value
                End If
            End Set
        End Property

        Public Property LastRecalculationSource() As AAdvacnedDrawingParametric
            Get
                Return oLastRecalculationSource
            End Get
            Protected Set(ByVal value As AAdvacnedDrawingParametric)
                If oLastRecalculationSource IsNot value Then
                    oLastRecalculationSource = value
                End If
            End Set
        End Property

        Public Property RecalculationDirection() As RecalculationDirections
            Get
                Return oRecalculationDirection
            End Get
            Protected Set(ByVal value As RecalculationDirections)
                If oRecalculationDirection <> value Then
                    oRecalculationDirection = value
                End If
            End Set
        End Property
    End Class

    Public Class ValidationErrorOccuredEventArgs
        Inherits EventArgs

        Private sErrorMessage As String = String.Empty

        Public Sub New(ByVal NewErrorMessage As String)
            ErrorMessage = NewErrorMessage
        End Sub

        Public Property ErrorMessage() As String
            Get
                Return sErrorMessage
            End Get
            Protected Set(ByVal value As String)
                ' VB string comparison treats Nothing as equal to an empty string, so passing
                ' Nothing leaves ErrorMessage as String.Empty rather than Nothing.
                If sErrorMessage <> value Then
                    sErrorMessage = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Abstract root of the sync argument classes. It adds only a public Handled flag, which stays
    ''' False until a handler sets it.
    ''' </summary>
    Public MustInherit Class SyncEventArgs
        Inherits EventArgs

        Private bHandled As Boolean = False

        Public Sub New()
        End Sub

        Public Property Handled() As Boolean
            Get
                Return bHandled
            End Get
            Set(ByVal value As Boolean)
                If bHandled <> value Then
                    bHandled = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds no data of its own beyond the inherited Handled flag.
    ''' </summary>
    Public Class ResettingSyncEventArgs
        Inherits SyncEventArgs

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Names a property and the dimension it is synced with. Both setters are protected, so these
    ''' values are fixed at construction.
    ''' </summary>
    Public Class DimensionSyncEventArgs
        Inherits SyncEventArgs

        Private sPropertyName As String = String.Empty
        Private oTargetDimension As WeltaRia.Dimension = Nothing

        ''' <summary>
        ''' Going through the setter means a Nothing name is kept as String.Empty, by the same
        ''' string comparison rule as ErrorMessage.
        ''' </summary>
        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetDimension As WeltaRia.Dimension)
            PropertyName = NewPropertyName
            TargetDimension = NewTargetDimension
        End Sub

        Public Property PropertyName() As String
            Get
                Return sPropertyName
            End Get
            Protected Set(ByVal value As String)
                If sPropertyName <> value Then
                    sPropertyName = value
                End If
            End Set
        End Property

        Public Property TargetDimension() As WeltaRia.Dimension
            Get
                Return oTargetDimension
            End Get
            Protected Set(ByVal value As WeltaRia.Dimension)
                If oTargetDimension IsNot value Then
                    oTargetDimension = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Counterpart of DimensionSyncEventArgs for a question target; the same Nothing-to-empty rule
    ''' applies to PropertyName.
    ''' </summary>
    Public Class QuestionSyncEventArgs
        Inherits SyncEventArgs

        Private sPropertyName As String = String.Empty
        Private oTargetQuestion As WeltaRia.Question = Nothing

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetQuestion As WeltaRia.Question)
            PropertyName = NewPropertyName
            TargetQuestion = NewTargetQuestion
        End Sub

        Public Property PropertyName() As String
            Get
                Return sPropertyName
            End Get
            Protected Set(ByVal value As String)
                If sPropertyName <> value Then
                    sPropertyName = value
                End If
            End Set
        End Property

        Public Property TargetQuestion() As WeltaRia.Question
            Get
                Return oTargetQuestion
            End Get
            Protected Set(ByVal value As WeltaRia.Question)
                If oTargetQuestion IsNot value Then
                    oTargetQuestion = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The target is typed as Object, so handlers must cast it themselves.
    ''' </summary>
    Public Class OtherSyncEventArgs
        Inherits SyncEventArgs

        Private sPropertyName As String = String.Empty
        Private oTargetObject As Object = Nothing

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetObject As Object)
            PropertyName = NewPropertyName
            TargetObject = NewTargetObject
        End Sub

        Public Property PropertyName() As String
            Get
                Return sPropertyName
            End Get
            Protected Set(ByVal value As String)
                If sPropertyName <> value Then
                    sPropertyName = value
                End If
            End Set
        End Property

        Public Property TargetObject() As Object
            Get
                Return oTargetObject
            End Get
            Protected Set(ByVal value As Object)
                If oTargetObject IsNot value Then
                    oTargetObject = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds a public SyncRequired flag that a handler can set to report that the sync is needed. It
    ''' stays False if no handler sets it.
    ''' </summary>
    Public Class DeterminingDimensionSyncRequiredEventArgs
        Inherits DimensionSyncEventArgs

        Private bSyncRequired As Boolean = False

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetDimension As WeltaRia.Dimension)
            MyBase.New(NewPropertyName, NewTargetDimension)
        End Sub

        Public Property SyncRequired() As Boolean
            Get
                Return bSyncRequired
            End Get
            Set(ByVal value As Boolean)
                If bSyncRequired <> value Then
                    bSyncRequired = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same pattern as the dimension variant, for a question target.
    ''' </summary>
    Public Class DeterminingQuestionSyncRequiredEventArgs
        Inherits QuestionSyncEventArgs

        Private bSyncRequired As Boolean = False

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetQuestion As WeltaRia.Question)
            MyBase.New(NewPropertyName, NewTargetQuestion)
        End Sub

        Public Property SyncRequired() As Boolean
            Get
                Return bSyncRequired
            End Get
            Set(ByVal value As Boolean)
                If bSyncRequired <> value Then
                    bSyncRequired = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same pattern again, for a target of any type.
    ''' </summary>
    Public Class DeterminingOtherSyncRequiredEventArgs
        Inherits OtherSyncEventArgs

        Private bSyncRequired As Boolean = False

        Public Sub New(ByVal NewPropertyName As String, ByVal NewTargetObject As Object)
            MyBase.New(NewPropertyName, NewTargetObject)
        End Sub

        Public Property SyncRequired() As Boolean
            Get
                Return bSyncRequired
            End Get
            Set(ByVal value As Boolean)
                If bSyncRequired <> value Then
                    bSyncRequired = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Every property has a public setter, so any handler can replace the window, the drawing
    ''' information or the detail id. DetailId starts at 0, and the parameterless constructor leaves
    ''' the other two Nothing.
    ''' </summary>
    Public Class RequestDrawingInfoEventArgs
        Inherits EventArgs

        Private mUnit As WeltaRia.AWindow
        Private mDrawingInfo As WeltaRia.PKLibrary.DrawingInformation
        Private mDetailId As Integer = 0

        Public Sub New()
        End Sub

        Public Sub New(ByVal unit As WeltaRia.AWindow, ByVal info As WeltaRia.PKLibrary.DrawingInformation)
            Me.New()
            mUnit = unit
            mDrawingInfo = info
        End Sub

        Public Property Unit() As WeltaRia.AWindow
            Get
                Return mUnit
            End Get
            Set(ByVal value As WeltaRia.AWindow)
                mUnit = value
            End Set
        End Property

        Public Property DrawingInfo() As WeltaRia.PKLibrary.DrawingInformation
            Get
                Return mDrawingInfo
            End Get
            Set(ByVal value As WeltaRia.PKLibrary.DrawingInformation)
                mDrawingInfo = value
            End Set
        End Property

        Public Property DetailId() As Integer
            Get
                Return mDetailId
            End Get
            Set(ByVal value As Integer)
                mDetailId = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlike the other sync classes, the constructor writes the fields directly, so a Nothing
    ''' property name is stored as Nothing. Parameters also has a public setter, while PropertyName
    ''' does not.
    ''' </summary>
    Public Class DrawingSyncEventArgs
        Inherits SyncEventArgs

        Private sPropertyName As String
        Private params As ParametricParameterList

        Public Sub New(ByVal propName As String, ByVal sourceParams As ParametricParameterList)
            sPropertyName = propName
            params = sourceParams
        End Sub

        Public Property PropertyName() As String
            Get
                Return sPropertyName
            End Get
            Protected Set(ByVal value As String)
                If sPropertyName <> value Then
                    sPropertyName = value
                End If
            End Set
        End Property

        Public Property Parameters() As ParametricParameterList
            Get
                Return params
            End Get
            Set(ByVal value As ParametricParameterList)
                params = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds SyncRequired to the drawing sync arguments, defaulting to False like the other
    ''' Determining variants.
    ''' </summary>
    Public Class DeterminingDrawingSyncRequiredEventArgs
        Inherits DrawingSyncEventArgs

        Private bSyncRequired As Boolean = False

        Public Sub New(ByVal propName As String, ByVal sourceParams As ParametricParameterList)
            MyBase.New(propName, sourceParams)
        End Sub

        Public Property SyncRequired() As Boolean
            Get
                Return bSyncRequired
            End Get
            Set(ByVal value As Boolean)
                If bSyncRequired <> value Then
                    bSyncRequired = value
                End If
            End Set
        End Property
    End Class
#End Region

#Region "Structures and Helpers"
    ''' <summary>
    ''' A value type with public fields, so assigning or passing it copies all three, and editing a
    ''' copy leaves the original unchanged. It fills the details slot of
    ''' SyncToWindowRequestedEventArgs.
    ''' </summary>
    Public Structure RecalculatedRequestReasonDetails
        Public RecalculationSource As AAdvacnedDrawingParametric
        Public LastRecalculationSource As AAdvacnedDrawingParametric
        Public RecalculationDirection As RecalculationDirections

        Public Sub New(ByVal NewRecalculationSource As AAdvacnedDrawingParametric, ByVal NewLastRecalculationSource As AAdvacnedDrawingParametric, ByVal NewRecalculationDirection As RecalculationDirections)
            RecalculationSource = NewRecalculationSource
            LastRecalculationSource = NewLastRecalculationSource
            RecalculationDirection = NewRecalculationDirection
        End Sub
    End Structure

    ''' <summary>
    ''' Groups a parametric with a depth number and the same source, last-source and direction
    ''' triple carried by RecalculatedEventArgs. All fields are public and are left unset by the
    ''' constructor.
    ''' </summary>
    Private Class BottomUpHelper
        Public ADP As AAdvacnedDrawingParametric
        Public Depth As Integer
        Public Source As AAdvacnedDrawingParametric
        Public LastSource As AAdvacnedDrawingParametric
        Public Direction As RecalculationDirections

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Pairs a text field for returned errors with a Guid. A default instance leaves the text as
    ''' Nothing.
    ''' </summary>
    Public Structure LoadedSerializationDetails
        Public ReturnErrors As String
        Public AssignedWindowID As Guid
    End Structure

    ''' <summary>
    ''' Values are explicit, so each member keeps its integer whether it is stored or compared as a
    ''' number.
    ''' </summary>
    Public Enum SyncToWindowRequestReasons As Integer
        NotSpecified = 0
        Recalculated = 1
        ' Members the PK libraries name (appended).
        Recalculate = 2
    End Enum
#End Region

#Region "Event Delegates"
    ''' <summary>
    ''' All these handlers take a sender and an arguments object except
    ''' BeforeDrawAdpAdornersEventHandler, which passes only the sender. The four assignment-change
    ''' handlers use plain EventArgs.
    ''' </summary>
    Public Delegate Sub AssignedMullChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AssignedWindowChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AssignedWindowGroupChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub AssignedWindowsetChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub BeforeDrawAdpAdornersEventHandler(ByVal sender As Object)
    Public Delegate Sub DefaultPropertyRequestedEventHandler(ByVal sender As Object, ByVal e As DefaultPropertyRequestedEventArgs)
    Public Delegate Sub DeterminingSyncingRequiredForDimensionEventHandler(ByVal sender As Object, ByVal e As DeterminingDimensionSyncRequiredEventArgs)
    Public Delegate Sub DeterminingSyncingRequiredForDrawingEventHandler(ByVal sender As Object, ByVal e As DeterminingDrawingSyncRequiredEventArgs)
    Public Delegate Sub DeterminingSyncingRequiredForOtherEventHandler(ByVal sender As Object, ByVal e As DeterminingOtherSyncRequiredEventArgs)
    Public Delegate Sub DeterminingSyncingRequiredForQuestionEventHandler(ByVal sender As Object, ByVal e As DeterminingQuestionSyncRequiredEventArgs)
    Public Delegate Sub DimensionChangedEventHandler(ByVal sender As Object, ByVal e As DimensionChangedEventArgs)
    Public Delegate Sub RecalculatedEventHandler(ByVal sender As Object, ByVal e As RecalculatedEventArgs)
    Public Delegate Sub RequestDrawingSettingsEventHandler(ByVal sender As Object, ByVal e As RequestDrawingInfoEventArgs)
    Public Delegate Sub ResettingPropertyBindingsEventHandler(ByVal sender As Object, ByVal e As ResettingSyncEventArgs)
    Public Delegate Sub SubParametricAddedEventHandler(ByVal sender As Object, ByVal e As SubParametricAddedEventArgs)
    ''' <summary>
    ''' Removal reuses SubParametricAddedEventArgs rather than a class of its own.
    ''' </summary>
    Public Delegate Sub SubParametricRemovedEventHandler(ByVal sender As Object, ByVal e As SubParametricAddedEventArgs)
    Public Delegate Sub SyncToWindowRequestedEventHandler(ByVal sender As Object, ByVal e As SyncToWindowRequestedEventArgs)
    Public Delegate Sub SyncingFromAssignedDimensionEventHandler(ByVal sender As Object, ByVal e As DimensionSyncEventArgs)
    Public Delegate Sub SyncingFromAssignedDrawingEventHandler(ByVal sender As Object, ByVal e As DrawingSyncEventArgs)
    Public Delegate Sub SyncingFromAssignedOtherEventHandler(ByVal sender As Object, ByVal e As OtherSyncEventArgs)
    Public Delegate Sub SyncingFromAssignedQuestionEventHandler(ByVal sender As Object, ByVal e As QuestionSyncEventArgs)
    ''' <summary>
    ''' The syncing-to group has dimension, other and question handlers but, unlike the syncing-from
    ''' group, none for drawings.
    ''' </summary>
    Public Delegate Sub SyncingToAssignedDimensionEventHandler(ByVal sender As Object, ByVal e As DimensionSyncEventArgs)
    Public Delegate Sub SyncingToAssignedOtherEventHandler(ByVal sender As Object, ByVal e As OtherSyncEventArgs)
    Public Delegate Sub SyncingToAssignedQuestionEventHandler(ByVal sender As Object, ByVal e As QuestionSyncEventArgs)
    Public Delegate Sub ValidationErrorOccuredEventHandler(ByVal sender As Object, ByVal e As ValidationErrorOccuredEventArgs)
#End Region

End Class
