' Each nested class caches facts about one AWindow for a bill-of-materials script, so later steps
' can read plain public fields instead of querying the window again. A constructor stores the
' window and then runs its Init methods in a fixed order. InitOtherFields copies scalar properties
' such as SeriesID or the product type. InitQuestions looks up named questions in the window's own
' question groups, falls back to the parent window for any still missing, and then records each
' question's backend answer name. InitDimensions reads the Frame Width dimension. When the window
' is Nothing, every Init method returns at once and the fields keep their defaults.
Imports WeltaRia
Imports WeltaRia.Interface
Imports WeltaRiaInterface
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Type-Specific <MethodGroup>  WindowInfo  Methods "

    Partial Private Class WindowInfo_WNRCE117
        ''' <summary>
        ''' Explicitly 0. This is the same value the other window-info classes' iPType fields keep
        ''' when their window is Nothing and InitOtherFields returns before assigning.
        ''' </summary>
        Public iPType As ProductTypes = 0
        ' Caching variables

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            ' Guards against a Nothing window, so every question and answer field stays Nothing.
            ' Without this guard, the QuestionGroups lookup below would fail on a null reference.
            If oWindow Is Nothing Then
                Return
            End If

            ' Looks in this window's own "Unit Type" group first. If the group is absent, both
            ' questions stay Nothing here and depend entirely on the parent-window search below.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
                Q3_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                ' Receives whatever group FindQuestion hands back. It is shared by both calls, so
                ' the second call may overwrite it, and it is never read after the searches.
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    ' The parent search runs only for questions the local group did not supply, so
                    ' a question found on this window takes precedence over one higher in the
                    ' chain.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oQuestionGroup, Q2_UnitType_DirectSetSideliteOptions)
                End If
                If Q3_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q3_UnitType_UnitType)
                End If
            End If

            ' Answers are cached only after both the local and the parent lookups. This way the
            ' answer comes from whichever window supplied the question, and an answer field stays
            ' Nothing when neither did.
            If Not Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
            If Not Q3_UnitType_UnitType Is Nothing Then
                QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

#Region " Constructor "

        ''' <summary>
        ''' Stores the window before calling InitOtherFields and then InitQuestions1. Each Init
        ''' method reads Me.oWindow, so assigning it first is required, or every Init method would
        ''' see Nothing and return early.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Keeps only the base product type as text. It has no series ID and no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNRCE111
        Public oWindow As AWindow
        Public sBasePType As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' Takes the text form of BaseProductType. WindowInfo_WNRCE93 keeps the same property
            ' typed as ProductTypes, while this field holds it as a String. With a Nothing window,
            ' the field stays Nothing rather than becoming an empty string.
            sBasePType = oWindow.BaseProductType.ToString
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches only the window's series ID. With a Nothing window, iSeriesID keeps the Integer
    ''' default of 0, so a caller cannot tell that case apart from a real series ID of 0.
    ''' </summary>
    Private Class WindowInfo_WNRCE108
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' A single read of SeriesID at construction. Any later change to the window's series
            ' is not reflected in this field.
            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Combines three kinds of cache: the series ID, the Assembly and Unit Type answers from the
    ''' "Unit Type" group, and the Frame Width dimension value.
    ''' </summary>
    Private Class WindowInfo_WNRCE109
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Caching variables
        Public Group2_UnitType As QuestionGroup
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        Public Q4_UnitType_Assembly As Question
        Public QV4_UnitType_AssemblyAnswer As String
        Public D1_FrameWidthFree As Dimension
        ''' <summary>
        ''' Starts at -1 and keeps that value when the window is Nothing or no Frame Width dimension
        ''' is found. For example, if FindDimension leaves D1_FrameWidthFree as Nothing, readers see
        ''' -1. If the dimension's Value is 36, readers see 36.
        ''' </summary>
        Public DV1_FrameWidthValue As Single = -1

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' Both questions come from the same local group. If that group is missing, each
            ' question is then searched for separately in the parent chain.
            Group2_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group2_UnitType Is Nothing Then
                Q3_UnitType_UnitType = Group2_UnitType.Questions("Unit Type")
                Q4_UnitType_Assembly = Group2_UnitType.Questions("Assembly")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                ' Unit Type and Assembly are searched independently. One question may come from
                ' this window while the other comes from an ancestor.
                If Q3_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q3_UnitType_UnitType)
                End If
                If Q4_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQuestionGroup, Q4_UnitType_Assembly)
                End If
            End If

            ' CurrentAnswerBackendName is captured once. The cached string does not follow later
            ' answer changes on the question.
            If Not Q3_UnitType_UnitType Is Nothing Then
                QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Not Q4_UnitType_Assembly Is Nothing Then
                QV4_UnitType_AssemblyAnswer = Q4_UnitType_Assembly.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If

            ' The dimension field is passed as the slot for FindDimension to fill. Unlike the
            ' question lookups, there is no parent-window fallback for dimensions.
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            If Not D1_FrameWidthFree Is Nothing Then
                ' Value is read only when a dimension object exists, which keeps the -1 default
                ' otherwise.
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If
        End Sub

#Region " Constructor "

        ''' <summary>
        ''' InitOtherFields, InitQuestions1 and InitDimensions each read only Me.oWindow and their
        ''' own fields, so none consumes another's results. Me.oWindow must still be set before any
        ''' of them run.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches only the series ID, with the same construction as WindowInfo_WNRCE108 and the same 0
    ''' result for a Nothing window.
    ''' </summary>
    Private Class WindowInfo_WNRCE110
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches the series ID and the product type (not the base type). Both keep their defaults, 0
    ''' and ProductTypes 0, when the window is Nothing.
    ''' </summary>
    Private Class WindowInfo_WNRCE106
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
            ' Assigned directly as ProductTypes, so readers can compare it against enum members
            ' without parsing text, unlike sBasePType elsewhere.
            iPType = oWindow.ProductType
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches only the series ID. A Nothing window leaves it at 0.
    ''' </summary>
    Private Class WindowInfo_WNRCE78
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches only the series ID, the same as WindowInfo_WNRCE78.
    ''' </summary>
    Private Class WindowInfo_WNRCE80
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    '''   This class is used to hold macro local variables cached at the start of the script.  
    '''   It should include a constructor that takes a AWindow object and places other neccessary objects
    '''   and variables in the class.
    ''' </summary>
    Private Class WindowInfo_WNRCE107
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Miscellaneous variables
        Public CFNotSet_DoesPanelFitInRobot As Boolean = True
        ''' <summary>
        ''' Starts False, while its companion CFNotSet_DoesPanelFitInRobot starts True. No member of
        ''' this class assigns either field, so after construction they always hold these initial
        ''' values.
        ''' </summary>
        Public CF_DoesPanelFitInRobot As Boolean

        ' Caching variables
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String
        Public Group3_Garden As QuestionGroup
        Public Q4_Garden_DoorModel As Question
        Public QV4_Garden_DoorModelAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' InitQuestions1 and InitQuestions2 each cover one question group. A missing "Unit
            ' Type" group has no effect on the "Garden" lookup.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q2_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQuestionGroup, Q2_UnitType_Assembly)
                End If
            End If

            If Not Q2_UnitType_Assembly Is Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' Same local-first, parent-fallback pattern as InitQuestions1, applied to the Door
            ' Model question in the "Garden" group.
            Group3_Garden = oWindow.QuestionGroups("Garden")
            If Not Group3_Garden Is Nothing Then
                Q4_Garden_DoorModel = Group3_Garden.Questions("Door Model")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q4_Garden_DoorModel Is Nothing Then
                    ' Uses its own oQuestionGroup local, so nothing found by the Unit Type search
                    ' leaks into this search.
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", oQuestionGroup, Q4_Garden_DoorModel)
                End If
            End If

            If Not Q4_Garden_DoorModel Is Nothing Then
                QV4_Garden_DoorModelAnswer = Q4_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs InitOtherFields, then InitQuestions1, then InitQuestions2. Each step tolerates a
        ''' Nothing window independently, so construction never fails on a Nothing argument.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Caches the series ID plus the Unit Type answer, and has no dimension lookup.
    ''' </summary>
    Private Class WindowInfo_WNRCE105
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Caching variables
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then
                    ' Only reached when the window has a parent and the local "Unit Type" group
                    ' did not yield the question. Otherwise, the question stays Nothing and so
                    ' does its cached answer.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q2_UnitType_UnitType)
                End If
            End If

            If Not Q2_UnitType_UnitType Is Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches only the series ID. A Nothing window leaves it at 0.
    ''' </summary>
    Private Class WindowInfo_WNRCE76
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    Private Class WindowInfo_WNRCE87
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Miscellaneous variables
        Public CFNotSet_DoesPanelFitInRobot As Boolean = True
        ''' <summary>
        ''' Neither the True-initialised NotSet flag nor this False value is changed by the
        ''' constructor, which only fills iSeriesID.
        ''' </summary>
        Public CF_DoesPanelFitInRobot As Boolean

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches only the series ID, with the same early return on a Nothing window.
    ''' </summary>
    Private Class WindowInfo_WNRCE79
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    '''   This class is used to hold macro local variables cached at the start of the script.  
    '''   It should include a constructor that takes a AWindow object and places other neccessary objects
    '''   and variables in the class.
    ''' </summary>
    Private Class WindowInfo_WNRCE95
        ''' <summary>
        ''' Has no iSeriesID and no InitOtherFields. The constructor only resolves the Brickmould or
        ''' Nail Fin question.
        ''' </summary>
        Public oWindow As AWindow

        ' Caching variables
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q2_Frame_BrickmouldorNailFin Is Nothing Then
                    ' The fallback asks the parent chain for the question under the same "Frame"
                    ' group name used locally.
                    oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oQuestionGroup, Q2_Frame_BrickmouldorNailFin)
                End If
            End If

            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then
                QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' InitQuestions1 is the only initialiser here. With a Nothing window, only oWindow is
            ' assigned, and it holds Nothing.
            InitQuestions1()
        End Sub

#End Region
    End Class

    ''' <summary>
    '''   This class is used to hold macro local variables cached at the start of the script.  
    '''   It should include a constructor that takes a AWindow object and places other neccessary objects
    '''   and variables in the class.
    ''' </summary>
    Private Class WindowInfo_WNRCE96
        ''' <summary>
        ''' Caches the series ID and two "Frame" group answers, both resolved by one local lookup
        ''' plus independent parent fallbacks.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Caching variables
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_OtherJambExtensionWidth As Question
        Public QV2_Frame_OtherJambExtensionWidthAnswer As String
        Public Q3_Frame_LumaExtensionMaterial As Question
        Public QV3_Frame_LumaExtensionMaterialAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                ' A found "Frame" group may still lack one of these questions. Each field is then
                ' checked separately before the parent search.
                Q2_Frame_OtherJambExtensionWidth = Group1_Frame.Questions("Other Jamb Extension Width")
                Q3_Frame_LumaExtensionMaterial = Group1_Frame.Questions("Luma Extension Material")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q2_Frame_OtherJambExtensionWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Other Jamb Extension Width", oQuestionGroup, Q2_Frame_OtherJambExtensionWidth)
                End If
                If Q3_Frame_LumaExtensionMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Luma Extension Material", oQuestionGroup, Q3_Frame_LumaExtensionMaterial)
                End If
            End If

            ' Both answers are kept as backend names, not display text. Either may stay Nothing
            ' when its question was found nowhere.
            If Not Q2_Frame_OtherJambExtensionWidth Is Nothing Then
                QV2_Frame_OtherJambExtensionWidthAnswer = Q2_Frame_OtherJambExtensionWidth.CurrentAnswerBackendName
            End If
            If Not Q3_Frame_LumaExtensionMaterial Is Nothing Then
                QV3_Frame_LumaExtensionMaterialAnswer = Q3_Frame_LumaExtensionMaterial.CurrentAnswerBackendName
            End If



        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches the series ID and the Assembly answer from the "Unit Type" group. Its question
    ''' handling mirrors InitQuestions1 of WindowInfo_WNRCE107, without the Garden lookup or panel
    ''' flags.
    ''' </summary>
    Private Class WindowInfo_WNRCE101
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Caching variables
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_Assembly As Question
        Public QV2_UnitType_AssemblyAnswer As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_Assembly = Group1_UnitType.Questions("Assembly")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q2_UnitType_Assembly Is Nothing Then
                    ' Only reached when the window has a parent and no local Assembly question was
                    ' found.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQuestionGroup, Q2_UnitType_Assembly)
                End If
            End If

            If Not Q2_UnitType_Assembly Is Nothing Then
                QV2_UnitType_AssemblyAnswer = Q2_UnitType_Assembly.CurrentAnswerBackendName
            End If

        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches the series ID, the Assembly and Unit Type answers, and the Frame Width value. It
    ''' differs from WindowInfo_WNRCE109 only in the order of question fields.
    ''' </summary>
    Private Class WindowInfo_WNRCE102
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Caching variables
        Public Group2_UnitType As QuestionGroup
        Public Q3_UnitType_Assembly As Question
        Public QV3_UnitType_AssemblyAnswer As String
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
        Public D1_FrameWidthFree As Dimension
        ''' <summary>
        ''' Keeps -1 when the Frame Width dimension is not found or the window is Nothing. Readers
        ''' comparing against a real width should test for this first.
        ''' </summary>
        Public DV1_FrameWidthValue As Single = -1

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group2_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group2_UnitType Is Nothing Then
                Q3_UnitType_Assembly = Group2_UnitType.Questions("Assembly")
                Q4_UnitType_UnitType = Group2_UnitType.Questions("Unit Type")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q3_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", oQuestionGroup, Q3_UnitType_Assembly)
                End If
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q4_UnitType_UnitType)
                End If
            End If

            If Not Q3_UnitType_Assembly Is Nothing Then
                QV3_UnitType_AssemblyAnswer = Q3_UnitType_Assembly.CurrentAnswerBackendName
            End If
            If Not Q4_UnitType_UnitType Is Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If

            ' FindDimension searches this window only. A Frame Width held by a parent window is
            ' not consulted.
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            If Not D1_FrameWidthFree Is Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches only the series ID. A Nothing window leaves it at 0.
    ''' </summary>
    Private Class WindowInfo_WNRCE74
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Keeps the base product type as text, the same as WindowInfo_WNRCE111.
    ''' </summary>
    Private Class WindowInfo_WNRCE104
        Public oWindow As AWindow
        Public sBasePType As String

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            sBasePType = oWindow.BaseProductType.ToString
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches only the series ID, with the same guard for a Nothing window.
    ''' </summary>
    Private Class WindowInfo_WNRCE75
        Public oWindow As AWindow
        Public iSeriesID As Integer

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    '''   This class is used to hold macro local variables cached at the start of the script.  
    '''   It should include a constructor that takes a AWindow object and places other neccessary objects
    '''   and variables in the class.
    ''' </summary>
    Private Class WindowInfo_WNRCE93
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Holds the base product type as ProductTypes. It stays 0 for a Nothing window, which is
        ''' the same value an actual zero-valued ProductTypes member would have.
        ''' </summary>
        Public iBasePType As ProductTypes = 0

        ' Caching variables
        Public Group2_UnitType As QuestionGroup
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        Public D1_FrameWidthFree As Dimension
        Public DV1_FrameWidthValue As Single = -1

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
            ' Uses BaseProductType rather than ProductType, unlike WindowInfo_WNRCE106 and
            ' WindowInfo_WNRCE71.
            iBasePType = oWindow.BaseProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group2_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group2_UnitType Is Nothing Then
                Q3_UnitType_UnitType = Group2_UnitType.Questions("Unit Type")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q3_UnitType_UnitType Is Nothing Then
                    ' The Unit Type question is searched in the parent chain only when the local
                    ' group was missing or lacked it.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q3_UnitType_UnitType)
                End If
            End If

            If Not Q3_UnitType_UnitType Is Nothing Then
                QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If

            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            If Not D1_FrameWidthFree Is Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Caches the series ID and the product type. There are no question or dimension lookups.
    ''' </summary>
    Private Class WindowInfo_WNRCE94
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

#End Region
    End Class

    ''' <summary>
    '''   This class is used to hold macro local variables cached at the start of the script.  
    '''   It should include a constructor that takes a AWindow object and places other neccessary objects
    '''   and variables in the class.
    ''' </summary>
    Private Class WindowInfo_WNRCE71
        ''' <summary>
        ''' Caches the series ID, the product type, the Unit Type answer and the Frame Width value.
        ''' It matches WindowInfo_WNRCE93 except that it reads ProductType rather than
        ''' BaseProductType.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        Public iPType As ProductTypes = 0

        ' Caching variables
        Public Group2_UnitType As QuestionGroup
        Public Q3_UnitType_UnitType As Question
        Public QV3_UnitType_UnitTypeAnswer As String
        Public D1_FrameWidthFree As Dimension
        Public DV1_FrameWidthValue As Single = -1

        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Group2_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group2_UnitType Is Nothing Then
                Q3_UnitType_UnitType = Group2_UnitType.Questions("Unit Type")
            End If

            ' Try to find the question at a higher level in the chain
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oQuestionGroup As QuestionGroup = Nothing

                If Q3_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", oQuestionGroup, Q3_UnitType_UnitType)
                End If
            End If

            ' The answer is cached only when a question was found locally or in an ancestor.
            ' Otherwise, QV3_UnitType_UnitTypeAnswer remains Nothing.
            If Not Q3_UnitType_UnitType Is Nothing Then
                QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then
                Return
            End If

            ' After this call, a found dimension replaces the -1 default with its Value, for
            ' example 48. A missing dimension leaves -1.
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            If Not D1_FrameWidthFree Is Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If
        End Sub

#Region " Constructor "

        <JitInPKCachingAttribute()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub

#End Region
    End Class

    Partial Private Class WindowInfo_WNRCE73
        ''' <summary>
        ''' Declares fields only. No Init method or constructor in this class body assigns them, so
        ''' they hold their type defaults until assigned elsewhere.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Caching variables
        Public Group1_Garden As QuestionGroup
        ''' <summary>
        ''' The question and its cached backend answer name form a pair, following the same naming
        ''' pattern as the "Garden" fields in WindowInfo_WNRCE107.
        ''' </summary>
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String
        ''' <summary>
        ''' The Unit Type group and question fields are declared alongside the Garden ones and
        ''' follow the same numbered naming as the other classes.
        ''' </summary>
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String
    End Class


#End Region

End Class
