''' <summary>
''' Keeps the dimension workflow settings for each window group and hands them out through shared
''' lookups. The settings object lives in the group's PropertyBag under a fixed key. GetSettings
''' reaches it from a group, windowset or window by walking up to the parent group, and creates and
''' stores a default instance when none is there, so later lookups on the same group return the same
''' object. When no group can be reached, a fresh detached instance is returned and changes to it
''' are not kept. The retired DimensionWorkflowSettings class is marked obsolete as an error, so any
''' reference to it fails to compile.
''' </summary>
<Obsolete("DimensionWorkflowSettings is nolonger supported. DimensionWorkflowSettingsTS should be used instead.", True)> _
Public Class DimensionWorkflowSettings
End Class

Public Class DimensionWorkflowSettingsTS

    ''' <summary>
    ''' Numbers are given explicitly and leave gaps, so each name keeps a fixed integer, and
    ''' renumbering would change the integer that any comparing code sees. A new settings object
    ''' starts at Typical, the 0 member, because the field is never assigned here.
    ''' </summary>
    Public Enum WorkflowTypes As Integer
        Typical = 0
        DoorVendor = 1
        InStore = 2
        InHome = 3
        ' Members the PK libraries name (appended).
        CallHeight = 4
        ' Members the PK libraries name (appended).
        AnswerByCallSize = 10
        AnswerByFrameSize = 11
        AnswerByInstallationSize = 12
        AssessmentWF = 13
        Custom_Only_ICE = 14
        DoorBackend_Sliding = 15
        DoorBackend_Standard = 16
        DoorOrderGuideWF = 17
        ExpressSale = 18
        FreeFormWorkFlow = 19
        HardCurtainwall_Fennoro = 20
        HomeDimensioning = 21
        In_Store_Entry = 22
        InsiderView = 23
        Manufacturer = 24
        NewCustomer = 25
        NonDirectional = 26
        None = 27
        NoneSelected = 28
        None_Stub = 29
        RO = 30
        Repair = 31
        Representative = 32
        SharedDimensions = 33
        SingleUnit = 34
        Slab = 35
        SlabFillWindow = 36
        Standard = 37
        StoreDimensioning = 38
        VariableUnit = 39
        Vendor = 40
        VendorApp = 41
        VendorDimensioning = 42
        Vendor_Lite = 43
        Vendor_Specific = 44
    End Enum

    ''' <summary>
    ''' A new settings object starts at NotSet (0), since this class never assigns the field.
    ''' </summary>
    Public Enum UnitTypes As Integer
        NotSet = 0
        SlabOnly = 1
        TrackSystem = 2
        ' Members the PK libraries name (appended).
        NonHDRH = 6
        None = 7
        Section = 8
        Slab = 9
        Unit = 10
        UnitSlabOnly = 11
    End Enum

    ''' <summary>
    ''' Plain holder that pairs a measurement type and an answer name with a single number.
    ''' QuestionOffsets maps a string key to one of these.
    ''' </summary>
    Public Class QuestionOffsetType
        Public MeasurementType As MeasurementTypes
        Public AnswerName As String
        Public Value As Single

        Public Sub New(ByVal type As MeasurementTypes, ByVal answer As String, ByVal val As Single)
            MeasurementType = type
            AnswerName = answer
            Value = val
        End Sub
    End Class

#Region "Private Variables"
    Private m_CurrentWF As WorkflowTypes
    Private m_CurrentUnitType As UnitTypes
    Private m_QuestionOffsets As Dictionary(Of String, QuestionOffsetType)
    Private m_ShowCalculatedDimensions As Boolean
    Private m_RoughOpeningIsFinishedOpening As Boolean

    ''' <summary>
    ''' The outer key is the window's ID and the inner key is the measurement type, so each window
    ''' holds at most one answer per measurement type.
    ''' </summary>
    Private m_EDSCallSizeAnswers As Dictionary(Of Guid, Dictionary(Of MeasurementTypes, Answer))
    Private m_DesiredSizeTolerance As Single
    Private m_ApplyDesiredSizeTolerenceTo1Wide As Boolean
    Private m_ShowWindowDimensionsBeforeWindowsetDimensions As Boolean
    Private m_MaxCustomMullSize As Single

    ''' <summary>
    ''' Key under which the settings sit in a group's PropertyBag. Changing it makes GetSettings
    ''' miss settings already stored there and create new defaults.
    ''' </summary>
    Private Const DimWFSettingsPropBagKey As String = "DimensionWorkflowSettingsTS"
#End Region
#Region "Properties"
    Public Property CurrentWorkFlow() As WorkflowTypes
        Get
            Return m_CurrentWF
        End Get
        Set(ByVal Value As WorkflowTypes)
            m_CurrentWF = Value
        End Set
    End Property
    Public Property CurrentUnitType() As UnitTypes
        Get
            Return m_CurrentUnitType
        End Get
        Set(ByVal Value As UnitTypes)
            m_CurrentUnitType = Value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read when Nothing, so callers can add entries directly. EDSCallSizeAnswers
    ''' works the same way.
    ''' </summary>
    Public Property QuestionOffsets() As Dictionary(Of String, QuestionOffsetType)
        Get
            If m_QuestionOffsets Is Nothing Then m_QuestionOffsets = New Dictionary(Of String, QuestionOffsetType)
            Return m_QuestionOffsets
        End Get
        Set(ByVal Value As Dictionary(Of String, QuestionOffsetType))
            m_QuestionOffsets = Value
        End Set
    End Property

    Public Property ShowCalculatedDimensions() As Boolean
        Get
            Return m_ShowCalculatedDimensions
        End Get
        Set(ByVal Value As Boolean)
            m_ShowCalculatedDimensions = Value
        End Set
    End Property

    Public Property RoughOpeningIsFinishedOpening() As Boolean
        Get
            Return m_RoughOpeningIsFinishedOpening
        End Get
        Set(ByVal Value As Boolean)
            m_RoughOpeningIsFinishedOpening = Value
        End Set
    End Property

    ''' <summary>
    ''' Defines a saved answer/call size per window per dimension type
    ''' </summary>
    Public Property EDSCallSizeAnswers() As Dictionary(Of Guid, Dictionary(Of MeasurementTypes, Answer))
        Get
            If m_EDSCallSizeAnswers Is Nothing Then m_EDSCallSizeAnswers = New Dictionary(Of Guid, Dictionary(Of MeasurementTypes, Answer))
            Return m_EDSCallSizeAnswers
        End Get
        Set(ByVal value As Dictionary(Of Guid, Dictionary(Of MeasurementTypes, Answer)))
            m_EDSCallSizeAnswers = value
        End Set
    End Property

    Public Property DesiredSizeTolerance() As Single
        Get
            Return m_DesiredSizeTolerance
        End Get
        Set(ByVal value As Single)
            m_DesiredSizeTolerance = value
        End Set
    End Property

    Public Property ApplyDesiredSizeTolerenceTo1Wide() As Boolean
        Get
            Return m_ApplyDesiredSizeTolerenceTo1Wide
        End Get
        Set(ByVal value As Boolean)
            m_ApplyDesiredSizeTolerenceTo1Wide = value
        End Set
    End Property

    Public Property ShowWindowDimensionsBeforeWindowsetDimensions() As Boolean
        Get
            Return m_ShowWindowDimensionsBeforeWindowsetDimensions
        End Get
        Set(ByVal value As Boolean)
            m_ShowWindowDimensionsBeforeWindowsetDimensions = value
        End Set
    End Property

    Public Property MaxCustomMullSize() As Single
        Get
            Return m_MaxCustomMullSize
        End Get
        Set(ByVal value As Single)
            m_MaxCustomMullSize = value
        End Set
    End Property
#End Region
#Region "Create/Retrieve"
    ''' <summary>
    ''' Builds a default instance and, when the group is not Nothing, stores it in the group,
    ''' overwriting whatever was there before.
    ''' </summary>
    Public Shared Function CreateSettings(ByVal windowGroup As AWindowGroup) As DimensionWorkflowSettingsTS
        Dim oSettings As New DimensionWorkflowSettingsTS
        ReplaceSettings(oSettings, windowGroup)
        Return oSettings
    End Function

    ''' <summary>
    ''' A Nothing group is ignored silently. Otherwise the given object replaces any earlier one
    ''' under the key, so later GetSettings calls on that group return it.
    ''' </summary>
    Public Shared Sub ReplaceSettings(ByVal settings As DimensionWorkflowSettingsTS, ByVal windowGroup As AWindowGroup)
        If windowGroup Is Nothing Then Exit Sub
        windowGroup.PropertyBag(DimWFSettingsPropBagKey) = settings
    End Sub

    Public Shared Function GetSettings(ByVal sourceWindowGroup As AWindowGroup) As DimensionWorkflowSettingsTS
        If Not sourceWindowGroup Is Nothing Then
            ' TryCast yields Nothing both when the key holds nothing and when it holds some other
            ' type. In either case a new default is created and stored, replacing that entry.
            Dim oSettings As DimensionWorkflowSettingsTS = TryCast(sourceWindowGroup.PropertyBag(DimWFSettingsPropBagKey), DimensionWorkflowSettingsTS)
            If oSettings Is Nothing Then oSettings = CreateSettings(sourceWindowGroup)
            Return oSettings
        Else
            Return New DimensionWorkflowSettingsTS()
        End If
    End Function

    Public Shared Function GetSettings(ByVal sourceWindowset As AWindowset) As DimensionWorkflowSettingsTS
        If Not sourceWindowset Is Nothing Then
            ' A windowset with no parent group falls into the group overload's Nothing branch and
            ' gets a detached instance.
            Return GetSettings(sourceWindowset.ParentWindowGroup)
        Else
            Return New DimensionWorkflowSettingsTS()
        End If
    End Function

    Public Shared Function GetSettings(ByVal sourceWindow As AWindow) As DimensionWorkflowSettingsTS
        ' Both the window and its windowset must be set. The windowset's parent group may still be
        ' Nothing, which again yields a detached instance.
        If Not sourceWindow Is Nothing AndAlso Not sourceWindow.ParentWindowset Is Nothing Then
            Return GetSettings(sourceWindow.ParentWindowset.ParentWindowGroup)
        Else
            Return New DimensionWorkflowSettingsTS()
        End If
    End Function

    ''' <summary>
    ''' Records an answer for one window and measurement type, and ignores a Nothing window. For a
    ''' window already present, Item(type) overwrites any answer for that type or adds it. For a new
    ''' window, an inner dictionary is created first.
    ''' </summary>
    Public Sub EDSCallSizeAnswerSet(ByVal sourceWindow As AWindow, ByVal type As MeasurementTypes, ByVal sourceAnswer As Answer)
        If EDSCallSizeAnswers Is Nothing Then EDSCallSizeAnswers = New Dictionary(Of Guid, Dictionary(Of MeasurementTypes, Answer))
        If sourceWindow Is Nothing Then Return

        If EDSCallSizeAnswers.ContainsKey(sourceWindow.ID) Then
            EDSCallSizeAnswers(sourceWindow.ID).Item(type) = sourceAnswer
        Else
            EDSCallSizeAnswers.Add(sourceWindow.ID, New Dictionary(Of MeasurementTypes, Answer))
            EDSCallSizeAnswers(sourceWindow.ID).Add(type, sourceAnswer)
        End If
    End Sub

    ''' <summary>
    ''' Returns False without touching targetAnswer when the window is Nothing or has no entry.
    ''' Otherwise TryGetValue decides, and on a miss it sets targetAnswer to Nothing as well as
    ''' returning False.
    ''' </summary>
    Public Function EDSCallSizeAnswerTryGet(ByVal sourceWindow As AWindow, ByVal type As MeasurementTypes, ByRef targetAnswer As Answer) As Boolean
        If sourceWindow Is Nothing _
            OrElse EDSCallSizeAnswers Is Nothing _
            OrElse Not EDSCallSizeAnswers.ContainsKey(sourceWindow.ID) Then
            Return False
        End If
        Return EDSCallSizeAnswers(sourceWindow.ID).TryGetValue(type, targetAnswer)
    End Function

#End Region
End Class
