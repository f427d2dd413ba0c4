' Builds rule-template descriptions by giving windows and windowsets cached unit numbers, picking
' a template ID, and running a public generator method whose name ends in that ID, found by
' reflection. BuildDescriptionsFromRules stores the MIREVELCommon source, the description source
' and the current description in shared fields. For each description it calls
' BuildDescriptionFromRules, which numbers every window and windowset before invoking the
' generator; the fields are reset after the loop, so BuildCustomConditionParams sees them while
' generators run. Unit numbers come from counters starting at 1 and are kept per object. A stack
' of window prefixes is pushed and popped around windows, and section names are built from rule
' target types.
Imports System.Collections.Generic
Imports System.Linq
Imports ZALDETIA.ProductConfigSpecAttributes
Imports ZALDETIA.ProductConfigSpecAnnotations
Imports System.Reflection
Imports AVS.Web


Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region " Types and variables for constructing descriptions in the new (simplified) algorithm "

    ''' <summary>
    ''' Cache of per-window info keyed by window reference; an entry is created once, so a window
    ''' keeps the unit number it was first given.
    ''' </summary>
    Private m_oWinProps As New Dictionary(Of AWindow, WindowInfo_DT)
    Private m_oWSProps As New Dictionary(Of AWindowset, WindowsetInfo_DT)

    ''' <summary>
    ''' Unit number of the window passed to SetCurrentWindow; stays -1 until that is called, and a
    ''' push made before then records "-1" as the prefix.
    ''' </summary>
    Private m_iCurrentWindow As Integer = -1
    ''' <summary>
    ''' Next number to hand out; the first window numbered gets 1, the next 2, with no reset in this
    ''' code.
    ''' </summary>
    Private m_iNextUnitNumber_Window As Integer = 1
    Private m_iNextUnitNumber_Windowset As Integer = 1
    ''' <summary>
    ''' Chooses whether pushed prefixes use the window's VisualIndicator or the current unit number;
    ''' it starts False, so unit numbers are used unless it is set elsewhere.
    ''' </summary>
    Private m_bUseVisualIndicatorForPrefix As Boolean = False
    ''' <summary>
    ''' Entries pair the owning window with its prefix, so a pop can check that the top entry
    ''' belongs to the window being left.
    ''' </summary>
    Private m_oPrevPrefixes As New Stack(Of KeyValuePair(Of AWindow, String))

#End Region

#Region " Constants "

#Region " Description Template Setting Targets "
#End Region
#Region " Line Item Description constants "

#End Region
#End Region

    ''' <summary>
    ''' Runs the steps in a fixed order: performance ratings first, then legacy descriptions, EDI,
    ''' the remake and original order number answers, and finally the room location answer.
    ''' </summary>
    Public Overridable Sub GenerateDescriptions(ByVal SourceCommon As MIREVELCommon)
        SetPerformanceRatings(SourceCommon)
        GenerateDescriptionsLegacy(SourceCommon)
        GenerateEDI(SourceCommon)
        GetRemakeAndOrigOrderNumberAnswers(SourceCommon)
        GetRoomLocationAnswer(SourceCommon)
    End Sub

    ''' <summary>
    ''' Looking up the window's info creates and numbers it if it has not been seen yet, so calling
    ''' this on a new window uses up the next unit number.
    ''' </summary>
    Public Sub SetCurrentWindow(ByVal SourceWindow As AWindow)
        m_oCurrentWindow = SourceWindow
        m_iCurrentWindow = GetWinProps(SourceWindow).UnitNumber
    End Sub

    Public Sub UpdatePrevPrefixes_Push(ByVal SourceWindow As AWindow)
        ' Pushes only for a window with no sub-unit type, or for one whose parent has more than
        ' one sub-unit; for other windows nothing is pushed.
        If SourceWindow.SubUnitType = SubUnitTypes.NotSpecified OrElse (SourceWindow.ParentWindow IsNot Nothing AndAlso SourceWindow.ParentWindow.SubUnits.Count > 1) Then
            If m_bUseVisualIndicatorForPrefix Then
                m_oPrevPrefixes.Push(New KeyValuePair(Of AWindow, String)(SourceWindow, SourceWindow.VisualIndicator))
            Else
                ' Records the current window's number, not SourceWindow's own number, so
                ' SetCurrentWindow should run first.
                m_oPrevPrefixes.Push(New KeyValuePair(Of AWindow, String)(SourceWindow, m_iCurrentWindow.ToString()))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Safe to call after a push that was skipped: nothing is removed unless the top entry belongs
    ''' to SourceWindow.
    ''' </summary>
    Public Sub UpdatePrevPrefixes_Pop(ByVal SourceWindow As AWindow)
        If m_oPrevPrefixes.Count > 0 Then
            ' Stack enumeration starts at the top, so element 0 is the most recent push; the Is
            ' test compares references.
            If m_oPrevPrefixes.ElementAtOrDefault(0).Key Is SourceWindow Then
                m_oPrevPrefixes.Pop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the current value, then advances, so calls yield 1, 2, 3 in turn.
    ''' </summary>
    Private Function GetNextUnitNumber_Window() As Integer
        Dim iUnitNumber As Integer = m_iNextUnitNumber_Window
        m_iNextUnitNumber_Window += 1
        Return iUnitNumber
    End Function

    Private Function GetNextUnitNumber_Windowset() As Integer
        Dim iUnitNumber As Integer = m_iNextUnitNumber_Windowset
        m_iNextUnitNumber_Windowset += 1
        Return iUnitNumber
    End Function

    Private Function DefineRuleTemplateDescriptions(ByVal source As DescriptionSource) As List(Of Description)
        Dim iDTID As Integer
        Dim oDescriptions As New List(Of Description)
        iDTID = ChooseDTID(source)
        FenmeroTrace.WriteLineIf(FenmeroTrace.Descriptions.TraceInfo, "{0} Description: Switch Description Template Result: <{1}>", New Object() {source.SourceType.ToString(), iDTID}, "DefineRuleTemplateDescriptions")
        ' A positive ID adds one line-item description marked as the switch-rule target; zero or
        ' the base ChooseDTID's -1 adds nothing and an empty list is returned.
        If iDTID > 0 AndAlso Not oDescriptions.Any(Function(oDesc) oDesc.IsLineItemDescription) Then
            Dim oNewDescription As New Description(SWITCH_RULE_DESCRIPTION_DEFAULT_NAME, iDTID)
            oNewDescription.IsLineItemDescription = True
            oNewDescription.IsSwitchRuleTarget = True
            oDescriptions.Add(oNewDescription)
        End If
        ' Unit restrictions are applied to each description before it is returned.
        For Each oDescription As Description In oDescriptions
            SetRestrictedUnits(oDescription, source)
        Next
        Return oDescriptions
    End Function

    ''' <summary>
    ''' Override point for choosing a template; the base returns -1, which means no template.
    ''' </summary>
    Protected Overridable Function ChooseDTID(ByVal source As DescriptionSource) As Integer
        Return -1
    End Function

    ''' <summary>
    ''' Override point; the base returns an empty map.
    ''' </summary>
    Protected Overridable Function ChooseDTs(ByVal source As DescriptionSource) As Dictionary(Of Integer, String)
        Return New Dictionary(Of Integer, String)
    End Function

    Private Sub BuildDescriptionsFromRules(ByVal descriptions As IEnumerable(Of Description), ByVal source As DescriptionSource)
        ' An empty sequence leaves the shared fields untouched.
        If descriptions.Count() > 0 Then
            ' Fields are set before the type check so the check can test the cast result; a
            ' non-MIREVELCommon source gives Nothing and fails it.
            m_oSourceCommon = TryCast(source.Source, MIREVELCommon)
            m_oDescriptionSource = source
            ' Only common descriptions backed by an MIREVELCommon source are accepted.
            If source.SourceType <> DescriptionSourceType.Common OrElse m_oSourceCommon Is Nothing Then
                Throw New NotSupportedException("Rule template descriptions only support common descriptions.")
            End If
            For Each oDescription As Description In descriptions
                m_oDescriptionObject = oDescription
                BuildDescriptionFromRules(oDescription.DescriptionTemplateID)
            Next
            ' Clearing the fields keeps later BuildCustomConditionParams calls from seeing this
            ' run's description and source.
            m_oSourceCommon = Nothing
            m_oDescriptionSource = Nothing
            m_oDescriptionObject = Nothing
        End If
    End Sub

    Protected Overridable Sub BuildDescriptionFromRules(ByVal iDescriptionTemplateID As Integer)
        ' The method is looked up on the runtime type, so derived classes can supply generators,
        ' e.g. ID 12 looks for "GenerateDescriptionTemplate_DT12"; GetMethod with only a name
        ' finds public methods.
        Dim oMethod As MethodInfo = Me.GetType().GetMethod("GenerateDescriptionTemplate_DT" & iDescriptionTemplateID.ToString())
        ' With no matching generator, the method returns before numbering windows or windowsets.
        If oMethod Is Nothing Then
            Return
        End If
        ' All windows are numbered before any windowset, in collection order; objects already
        ' cached keep their numbers.
        For Each oWindow As AWindow In m_oSourceCommon.Windows
            BuildWindowPropertiesForDescription(oWindow)
        Next
        For Each oWindowset As AWindowset In m_oSourceCommon.WindowSets
            BuildWindowsetPropertiesForDescription(oWindowset)
        Next
        ' Invoked with no arguments, so the generator must take no parameters; exceptions it
        ' throws arrive wrapped in a TargetInvocationException.
        oMethod.Invoke(Me, New Object() {})
    End Sub

    Private Sub BuildWindowsetPropertiesForDescription(ByVal oWindowset As AWindowset)
        If Not m_oWSProps.ContainsKey(oWindowset) Then
            Dim oInfo As New WindowsetInfo_DT(oWindowset, GetNextUnitNumber_Windowset())
            m_oWSProps.Add(oWindowset, oInfo)
        End If
    End Sub

    ''' <summary>
    ''' Creates and numbers the entry on first request.
    ''' </summary>
    Private Function GetWSProps(ByVal oWindowset As AWindowset) As WindowsetInfo_DT
        Dim oInfo As WindowsetInfo_DT = Nothing
        If Not m_oWSProps.TryGetValue(oWindowset, oInfo) Then
            BuildWindowsetPropertiesForDescription(oWindowset)
            m_oWSProps.TryGetValue(oWindowset, oInfo)
        End If
        Return oInfo
    End Function

    Private Sub BuildWindowPropertiesForDescription(ByVal oWindow As AWindow)
        If Not m_oWinProps.ContainsKey(oWindow) Then
            Dim oInfo As New WindowInfo_DT(oWindow, GetNextUnitNumber_Window())
            m_oWinProps.Add(oWindow, oInfo)
        End If
    End Sub

    ''' <summary>
    ''' Same lazy create-then-read lookup as for windowsets.
    ''' </summary>
    Private Function GetWinProps(ByVal oWindow As AWindow) As WindowInfo_DT
        Dim oInfo As WindowInfo_DT = Nothing
        If Not m_oWinProps.TryGetValue(oWindow, oInfo) Then
            BuildWindowPropertiesForDescription(oWindow)
            m_oWinProps.TryGetValue(oWindow, oInfo)
        End If
        Return oInfo
    End Function

    ''' <summary>
    ''' Joins prefix and base as "prefix - base"; with an empty prefix only the base is returned.
    ''' </summary>
    Private Function GetSectionNameByTargetType(ByVal TargetType As String, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal ActionName As String, ByVal ActionExtraInfo As String, ByVal RuleID As Integer) As String
        Dim sSectionBase As String
        Dim sSectionPrefix As String = GetSectionPrefixByTargetType(TargetType, QuestionGroupName, QuestionName, ActionName, ActionExtraInfo)
        sSectionBase = ""
        ' For static text from a template setting, the base is the rule ID, or the text itself
        ' when the ID is 0, e.g. RuleID 7 gives "7"; otherwise the base is the question name.
        If TargetType.Equals(TARGET_TYPE_DESCRIPTION_TEMPLATE_SETTING) AndAlso ActionName.Equals(PARTIAL_DESCRIPTION_STATIC_TEXT_COMMAND) Then
            sSectionBase = GetSectionBaseForStaticTextItem(ActionExtraInfo, RuleID)
        Else
            sSectionBase = QuestionName
        End If
        If sSectionPrefix.Length > 0 Then
            Return sSectionPrefix & " - " & sSectionBase
        End If
        Return sSectionBase
    End Function

    Private Function GetSectionPrefixByTargetType(ByVal TargetType As String, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal ActionName As String, ByVal ActionExtraInfo As String) As String
        Dim sSectionPrefix As String = ""
        ' Target types not listed here fall through with an empty prefix.
        Select Case TargetType
            Case TARGET_TYPE_WINDOW_QUESTION
                sSectionPrefix = QuestionGroupName
            Case TARGET_TYPE_WRAPPING_QUESTION
                sSectionPrefix = WRAPPING_SECTION_NAME_PREFIX & QuestionGroupName
            Case TARGET_TYPE_WINDOW_DIMENSION
                sSectionPrefix = WINDOW_DIMENSIONS_SECTION_NAME
            Case TARGET_TYPE_WINDOWSET_DIMENSION
                sSectionPrefix = WINDOWSET_DIMENSIONS_SECTION_NAME
            Case TARGET_TYPE_WINDOWGROUP_DIMENSION
                sSectionPrefix = WINDOWGROUP_DIMENSIONS_SECTION_NAME
            Case TARGET_TYPE_LAYOUT_QUESTION
                sSectionPrefix = LAYOUT_QUESTIONS_SECTION_NAME
            Case TARGET_TYPE_GRILLE_APP_QUESTION, TARGET_TYPE_GRILLE_PATTERN_QUESTION
                sSectionPrefix = GRILLE_SECTION_NAME
            Case "MullValue", TARGET_TYPE_EXTENSIBLE_MULL_QUESTION
                sSectionPrefix = MULL_SECTION_NAME
            Case TARGET_TYPE_PRODUCT_INFO, "GrilleApp", "GrillePattern"
                sSectionPrefix = ""
            ' A template setting gets a prefix only for the static text action; other actions
            ' leave it empty.
            Case TARGET_TYPE_DESCRIPTION_TEMPLATE_SETTING
                If ActionName.Equals(PARTIAL_DESCRIPTION_STATIC_TEXT_COMMAND) Then
                    sSectionPrefix = PARTIAL_DESCRIPTION_STATIC_TEXT_SECTION_PREFIX_TEXT_ONLY
                End If
        End Select
        Return sSectionPrefix
    End Function

    Private Function GetSectionBaseForStaticTextItem(ByVal StaticText As String, ByVal RuleID As Integer) As String
        If RuleID = 0 Then
            Return StaticText
        End If
        Return RuleID.ToString()
    End Function

    Public Function BuildCustomConditionParams(ByVal SourceWindow As AWindow) As CustomDescriptionConditionParam
        Dim oParams As CustomDescriptionConditionParam
        Dim oWindowGroup As AWindowGroup
        Dim oWindowset As AWindowset
        Dim oWrapping As MIREVELWrapping = SourceWindow.ParentWrapping
        oWindowset = SourceWindow.ParentWindowset
        oWindowGroup = Nothing
        ' A window with no windowset has no window group either.
        If oWindowset IsNot Nothing Then
            oWindowGroup = oWindowset.ParentWindowGroup
        End If
        ' The condition params carry the description and source from the shared fields, which are
        ' only set while BuildDescriptionsFromRules runs; section and segment are passed as typed
        ' Nothing.
        oParams = New CustomDescriptionConditionParam(SourceWindow, oWindowset, oWrapping, oWindowGroup, m_oDescriptionObject, m_oDescriptionSource, CType(Nothing, DescriptionSection), CType(Nothing, DescriptionSegment))
        Return oParams
    End Function

    ''' <summary>
    ''' Forwards to the eight-argument overload, passing 0 as the last argument.
    ''' </summary>
    Protected Sub ApplyRuleBasedAction(ByVal TargetType As String, ByVal QGName As String, ByVal QuestionName As String, ByVal AnswerName As String, ByVal ActionName As String, ByVal ActionExtraInfo As String, ByVal RuleOrder As Integer)
        ApplyRuleBasedAction(TargetType, QGName, QuestionName, AnswerName, ActionName, ActionExtraInfo, RuleOrder, 0)
    End Sub

End Class
