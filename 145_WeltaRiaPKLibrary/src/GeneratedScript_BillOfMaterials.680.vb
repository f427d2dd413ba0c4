' Builds small snapshot objects, nested in GeneratedScript_BillOfMaterials, that each read a fixed
' set of facts from one WeltaRia window or grille application when they are constructed. Those
' facts are series ID, product type or configuration, base product type as an enum name string,
' named question answers and the frame width dimension. Every constructor stores its argument
' first and then runs its Init methods in a fixed order, and each Init method returns at once when
' that argument is Nothing, leaving the field defaults in place. Question lookups try the window's
' own question group first and fall back to the parent window only for questions still missing.
' Answers are copied as strings, so later edits to a question are not seen until a new object is
' built.
Imports ZALDETIA.Language
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowInfo_WNRCE73 class"
    Private Partial Class WindowInfo_WNRCE73

        ''' <summary>
        ''' Copies SeriesID into iSeriesID. It runs first in the constructor, and like every Init
        ''' method here it leaves its field at the default (0 for an Integer) when no window was
        ''' given.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1() ' This is an init method for Questions
            ' Without a window nothing can be looked up, so Group1_Garden, Q2_Garden_DoorModel and
            ' its answer stay Nothing.
            If oWindow Is Nothing Then Return

            ' The window's own "Garden" group is searched first; the parent window is consulted
            ' below, and only for what this step did not find.
            Group1_Garden = oWindow.QuestionGroups.Item("Garden")

            ' The group lookup can yield Nothing, and reading Questions from Nothing would throw a
            ' NullReferenceException, so this guard is needed.
            If Group1_Garden IsNot Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions.Item("Door Model")
            End If

            ' Fallback for child windows: a question absent from the child's groups is sought in
            ' the parent's. For example, if this window has no "Garden" group at all,
            ' Q2_Garden_DoorModel is still Nothing here and the parent is asked. If the child
            ' already had it, the parent is never searched, so a child's own question takes
            ' precedence over the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' QG only receives whatever group FindQuestion may report. It is local to this
                ' block and is never read, since only the question is kept.
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q2_Garden_DoorModel Is Nothing Then
                    ' The field itself is handed to FindQuestion so a question found in the parent
                    ' can be stored in it; the Nothing check below covers the case where the
                    ' parent has none either.
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", QG, Q2_Garden_DoorModel)
                End If
            End If

            ' The answer is copied as a String at construction time, so QV2_Garden_DoorModelAnswer
            ' keeps this value even if the question is answered differently later. It stays
            ' Nothing when the question was found nowhere.
            If Q2_Garden_DoorModel IsNot Nothing Then
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Same local-then-parent search as InitQuestions1, but for the "Unit Type" question in the
        ''' "Unit Type" group. The two methods fill separate fields, so neither depends on the other
        ''' having run.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2() ' This is an init method for Questions
            If oWindow Is Nothing Then Return

            Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions.Item("Unit Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG, Q4_UnitType_UnitType)
                End If
            End If

            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Me.oWindow must be assigned before the Init calls, because those methods read the field,
        ''' not this parameter. If they ran first, they would see Nothing and return without filling
        ''' anything.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region "GrilleAppInfo_WNRCE73 class"
    ''' <summary>
    ''' Holds a grille application and its GAI number; unlike GrilleAppInfo_WNRCE24 it reads no
    ''' questions.
    ''' </summary>
    Private Class GrilleAppInfo_WNRCE73
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Integer '= ga.GAI

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            ' With no grille application, iGAI keeps 0.
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            ' Must precede InitOtherFields, which reads the field ga rather than the parameter.
            Me.ga = ga
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE92 class"
    ''' <summary>
    ''' Snapshot of one window: its series ID, the "Unit Type" and "Assembly" answers of the "Unit
    ''' Type" group, the "Door Model" answer of the "Garden" group, and one flag pair.
    ''' </summary>
    Private Class WindowInfo_WNRCE92
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and its CF_ partner starts False; no code in this class
        ''' changes either one.
        ''' </summary>
        Public CFNotSet_DoesPanelFitInRobot As Boolean = True
        Public CF_DoesPanelFitInRobot As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_UnitType As WeltaRia.Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_Assembly As WeltaRia.Question
        Public QV3_UnitType_AssemblyAnswer As String
        Public Group4_Garden As WeltaRia.QuestionGroup
        Public Q5_Garden_DoorModel As WeltaRia.Question
        Public QV5_Garden_DoorModelAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1() ' This is an init method for Questions
            If oWindow Is Nothing Then Return

            ' Both questions below come from this one group lookup. If it yields Nothing, both
            ' fall through to the parent search.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions.Item("Unit Type")
                Q3_UnitType_Assembly = Group1_UnitType.Questions.Item("Assembly")
            End If

            ' Each question is checked separately, so results can be mixed. With "Unit Type" found
            ' locally and "Assembly" missing, only the second FindQuestion call runs, and the
            ' first question keeps its local value.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One QG is shared by both calls, so when both run it ends with whatever the
                ' second call leaves; it is never read afterwards.
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG, Q2_UnitType_UnitType)
                End If
                If Q3_UnitType_Assembly Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Assembly", QG, Q3_UnitType_Assembly)
                End If
            End If

            If Q2_UnitType_UnitType IsNot Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If

            ' Each answer is read only from its own question, so one missing question leaves only
            ' its own answer Nothing.
            If Q3_UnitType_Assembly IsNot Nothing Then
                QV3_UnitType_AssemblyAnswer = Q3_UnitType_Assembly.CurrentAnswerBackendName
            End If

        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions2() ' This is an init method for Questions
            If oWindow Is Nothing Then Return

            ' The "Garden" lookup is independent of the "Unit Type" group above, so one group can
            ' come from this window and the other from the parent.
            Group4_Garden = oWindow.QuestionGroups.Item("Garden")

            If Group4_Garden IsNot Nothing Then
                Q5_Garden_DoorModel = Group4_Garden.Questions.Item("Door Model")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q5_Garden_DoorModel Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", QG, Q5_Garden_DoorModel)
                End If
            End If

            If Q5_Garden_DoorModel IsNot Nothing Then
                QV5_Garden_DoorModelAnswer = Q5_Garden_DoorModel.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' Order matters only in that oWindow is set first; after that the three Init methods fill
        ''' disjoint fields.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE72 class"
    ''' <summary>
    ''' Minimal snapshot: only the series ID plus one flag pair that keeps its initial values.
    ''' </summary>
    Private Class WindowInfo_WNRCE72
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public CFNotSet_DoesPanelFitInRobot As Boolean = True
        Public CF_DoesPanelFitInRobot As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE64 class"
    ''' <summary>
    ''' Keeps only the base product type, as text.
    ''' </summary>
    Private Class WindowInfo_WNRCE64
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String ' = [AWindow].BaseProductType

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            ' CType to System.Enum boxes the value, so ToString returns the enum member's name
            ' rather than its number; a value matching no named member comes back as its digits.
            ' Code comparing sBasePType must therefore use member names as strings.
            sBasePType = CType(oWindow.BaseProductType, System.Enum).ToString
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE85 class"
    ''' <summary>
    ''' Carries just the series ID; InitOtherFields is its only Init method.
    ''' </summary>
    Private Class WindowInfo_WNRCE85
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE90 class"
    Private Class WindowInfo_WNRCE90
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Starts at 0 so it holds a defined ProductTypes value when no window is given. Otherwise
        ''' InitOtherFields overwrites it with the window's ProductType.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0 'AWindow.ProductType
        Public Group2_UnitType As WeltaRia.QuestionGroup
        Public Q3_UnitType_UnitType As WeltaRia.Question
        Public QV3_UnitType_UnitTypeAnswer As String
        Public D1_FrameWidthFree As WeltaRia.Dimension
        ''' <summary>
        ''' -1 remains when no window is given or the dimension is not found, which lets readers
        ''' tell "no value" apart from a real width of 0.
        ''' </summary>
        Public DV1_FrameWidthValue As Single = -1

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
            ' ProductType is stored as the enum value itself, unlike BaseProductType, which other
            ' classes here keep as text.
            iPType = oWindow.ProductType
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1() ' This is an init method for Questions
            If oWindow Is Nothing Then Return

            ' Local-then-parent search for the "Unit Type" answer, as in the other WindowInfo
            ' classes.
            Group2_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group2_UnitType IsNot Nothing Then
                Q3_UnitType_UnitType = Group2_UnitType.Questions.Item("Unit Type")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q3_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", QG, Q3_UnitType_UnitType)
                End If
            End If

            If Q3_UnitType_UnitType IsNot Nothing Then
                QV3_UnitType_UnitTypeAnswer = Q3_UnitType_UnitType.CurrentAnswerBackendName
            End If

        End Sub

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitDimensions()
            If oWindow Is Nothing Then Return
            oWindow.FindDimension("Frame Width", D1_FrameWidthFree)
            If D1_FrameWidthFree IsNot Nothing Then
                DV1_FrameWidthValue = D1_FrameWidthFree.Value
            End If
        End Sub


        ''' <summary>
        ''' InitDimensions runs last but does not depend on the other two methods; all three rely
        ''' only on oWindow having been set first.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitDimensions()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE37 class"
    ''' <summary>
    ''' Carries the base product type text and ten flag pairs; only sBasePType is filled, by
    ''' InitOtherFields.
    ''' </summary>
    Private Class WindowInfo_WNRCE37
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String ' = [AWindow].BaseProductType
        Public CFNotSet_A185I776Cmto As Boolean = True
        Public CF_A185I776Cmto As Boolean
        Public CFNotSet_A188I776Cmto As Boolean = True
        Public CF_A188I776Cmto As Boolean
        Public CFNotSet_A189I776Cmto As Boolean = True
        Public CF_A189I776Cmto As Boolean
        Public CFNotSet_A191I776Cmto As Boolean = True
        Public CF_A191I776Cmto As Boolean
        Public CFNotSet_A190I776Cmto As Boolean = True
        Public CF_A190I776Cmto As Boolean
        Public CFNotSet_A192I776Cmto As Boolean = True
        Public CF_A192I776Cmto As Boolean
        Public CFNotSet_A183I776Cmto As Boolean = True
        Public CF_A183I776Cmto As Boolean
        Public CFNotSet_A186I776Cmto As Boolean = True
        Public CF_A186I776Cmto As Boolean
        Public CFNotSet_A184I776Cmto As Boolean = True
        Public CF_A184I776Cmto As Boolean
        Public CFNotSet_A187I776Cmto As Boolean = True
        Public CF_A187I776Cmto As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            ' Same boxing to System.Enum as elsewhere, so sBasePType holds the member name.
            sBasePType = CType(oWindow.BaseProductType, System.Enum).ToString
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE61 class"
    ''' <summary>
    ''' Holds both the product type as an enum value and the base product type as text, alongside
    ''' two flag pairs that keep their initial values.
    ''' </summary>
    Private Class WindowInfo_WNRCE61
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0 'AWindow.ProductType
        Public sBasePType As String ' = [AWindow].BaseProductType
        Public CFNotSet_IsThisASliderDoorSidelite As Boolean = True
        Public CF_IsThisASliderDoorSidelite As Boolean
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            ' Both fields are read from the same window, so they describe one product; when the
            ' window is Nothing, iPType stays 0 and sBasePType stays Nothing.
            iPType = oWindow.ProductType
            sBasePType = CType(oWindow.BaseProductType, System.Enum).ToString
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE56 class"
    ''' <summary>
    ''' Combines product type, base type text, seven flag pairs and the "Commodity Door" answer from
    ''' the "Unit Type" group.
    ''' </summary>
    Private Class WindowInfo_WNRCE56
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0 'AWindow.ProductType
        Public sBasePType As String ' = [AWindow].BaseProductType
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean
        Public CFNotSet_IsThisASliderDoorSidelite As Boolean = True
        Public CF_IsThisASliderDoorSidelite As Boolean
        Public CFNotSet_A18I873Cmto As Boolean = True
        Public CF_A18I873Cmto As Boolean
        Public CFNotSet_A36I873Cmto As Boolean = True
        Public CF_A36I873Cmto As Boolean
        Public CFNotSet_A37I873Cmto As Boolean = True
        Public CF_A37I873Cmto As Boolean
        Public CFNotSet_A38I873Cmto As Boolean = True
        Public CF_A38I873Cmto As Boolean
        Public CFNotSet_A61I873Cmto As Boolean = True
        Public CF_A61I873Cmto As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_CommodityDoor As WeltaRia.Question
        Public QV2_UnitType_CommodityDoorAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
            sBasePType = CType(oWindow.BaseProductType, System.Enum).ToString
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1() ' This is an init method for Questions
            If oWindow Is Nothing Then Return

            ' "Commodity Door" is sought in this window's "Unit Type" group first, and in the
            ' parent only if still missing after this.
            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_CommodityDoor = Group1_UnitType.Questions.Item("Commodity Door")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_CommodityDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", QG, Q2_UnitType_CommodityDoor)
                End If
            End If

            ' QV2_UnitType_CommodityDoorAnswer stays Nothing when neither window supplies the
            ' question.
            If Q2_UnitType_CommodityDoor IsNot Nothing Then
                QV2_UnitType_CommodityDoorAnswer = Q2_UnitType_CommodityDoor.CurrentAnswerBackendName
            End If

        End Sub


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            ' InitOtherFields and InitQuestions1 fill disjoint fields; only the earlier assignment
            ' of oWindow is required before them.
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE16 class"
    ''' <summary>
    ''' Has no Init methods: the constructor only stores the window, so every other field keeps its
    ''' initial value.
    ''' </summary>
    Private Class WindowInfo_WNRCE16
        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A61I873Cmto As Boolean = True
        Public CF_A61I873Cmto As Boolean
        Public CFNotSet_A181I755Cmto As Boolean = True
        Public CF_A181I755Cmto As Boolean
        Public CFNotSet_A36I873Cmto As Boolean = True
        Public CF_A36I873Cmto As Boolean
        Public CFNotSet_A37I873Cmto As Boolean = True
        Public CF_A37I873Cmto As Boolean
        Public CFNotSet_A38I873Cmto As Boolean = True
        Public CF_A38I873Cmto As Boolean

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE24 class"
    ''' <summary>
    ''' Series ID and base product type text plus eleven flag pairs; InitOtherFields fills the first
    ''' two.
    ''' </summary>
    Private Class WindowInfo_WNRCE24
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public sBasePType As String ' = [AWindow].BaseProductType
        Public CFNotSet_A184I776Cmto As Boolean = True
        Public CF_A184I776Cmto As Boolean
        Public CFNotSet_A187I776Cmto As Boolean = True
        Public CF_A187I776Cmto As Boolean
        Public CFNotSet_A185I776Cmto As Boolean = True
        Public CF_A185I776Cmto As Boolean
        Public CFNotSet_A188I776Cmto As Boolean = True
        Public CF_A188I776Cmto As Boolean
        Public CFNotSet_A189I776Cmto As Boolean = True
        Public CF_A189I776Cmto As Boolean
        Public CFNotSet_A191I776Cmto As Boolean = True
        Public CF_A191I776Cmto As Boolean
        Public CFNotSet_A190I776Cmto As Boolean = True
        Public CF_A190I776Cmto As Boolean
        Public CFNotSet_A192I776Cmto As Boolean = True
        Public CF_A192I776Cmto As Boolean
        Public CFNotSet_A183I776Cmto As Boolean = True
        Public CF_A183I776Cmto As Boolean
        Public CFNotSet_A186I776Cmto As Boolean = True
        Public CF_A186I776Cmto As Boolean
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
            ' iSeriesID and sBasePType are set together, so either both reflect the window or,
            ' with no window, both keep their defaults.
            sBasePType = CType(oWindow.BaseProductType, System.Enum).ToString
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "GrilleAppInfo_WNRCE24 class"
    ''' <summary>
    ''' Reads one question directly from a grille application, alongside its GAI number.
    ''' </summary>
    Private Class GrilleAppInfo_WNRCE24
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Integer '= ga.GAI
        Public Q1_ga_SpacerBarIncluded As WeltaRia.Question
        Public QV1_ga_SpacerBarIncludedAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If ga Is Nothing Then Return
            iGAI = ga.GAI
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1() ' This is an init method for Questions
            If ga Is Nothing Then Return
            ' Read straight from the grille application's own Questions, with no group and no
            ' parent fallback, so a grille application without "Spacer Bar Included" leaves both
            ' fields Nothing.
            Q1_ga_SpacerBarIncluded = ga.Questions.Item("Spacer Bar Included")
            If Q1_ga_SpacerBarIncluded IsNot Nothing Then
                QV1_ga_SpacerBarIncludedAnswer = Q1_ga_SpacerBarIncluded.CurrentAnswerBackendName
            End If
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            Me.ga = ga
            InitOtherFields()
            ' InitQuestions1 uses only ga, so it would work in either order with InitOtherFields;
            ' ga must be set before both.
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE10 class"
    ''' <summary>
    ''' Captures product type, product configuration and the "Mulling Construction Method" answer.
    ''' </summary>
    Private Class WindowInfo_WNRCE10
        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = 0 'AWindow.ProductType
        Public iPConf As WeltaRia.ProductConfigurations = 0 'AWindow.ProductConfiguration
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
            ' ProductConfiguration is kept as an enum value, defaulting to 0 when no window is
            ' given.
            iPConf = oWindow.ProductConfiguration
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1() ' This is an init method for Questions
            If oWindow Is Nothing Then Return

            Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")

            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions.Item("Mulling Construction Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    ' As in the other classes, the parent is asked only when the local "Unit Type"
                    ' group did not supply this question.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", QG, Q2_UnitType_MullingConstructionMethod)
                End If
            End If

            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If

        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE58 class"
    ''' <summary>
    ''' Keeps only the base product type name.
    ''' </summary>
    Private Class WindowInfo_WNRCE58
        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String ' = [AWindow].BaseProductType

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            sBasePType = CType(oWindow.BaseProductType, System.Enum).ToString
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE17 class"
    Private Class WindowInfo_WNRCE17
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Unlike the classes that keep sBasePType as a string, this keeps BaseProductType as a
        ''' ProductTypes value, so comparisons with it are against enum members; 0 remains when no
        ''' window is given.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = 0 'AWindow.BaseProductType
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iBasePType = oWindow.BaseProductType
        End Sub

        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE60 class"
    ''' <summary>
    ''' Has no InitOtherFields; it captures only the "Staining mode" answer.
    ''' </summary>
    Private Class WindowInfo_WNRCE60
        Public oWindow As WeltaRia.AWindow
        Public Group1_ColorFinish As WeltaRia.QuestionGroup
        Public Q2_ColorFinish_Stainingmode As WeltaRia.Question
        Public QV2_ColorFinish_StainingmodeAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1() ' This is an init method for Questions
            If oWindow Is Nothing Then Return

            ' The group name is passed exactly as written, spaces and slash included, both here
            ' and in the parent search below.
            Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")

            If Group1_ColorFinish IsNot Nothing Then
                Q2_ColorFinish_Stainingmode = Group1_ColorFinish.Questions.Item("Staining mode")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q2_ColorFinish_Stainingmode Is Nothing Then
                    ' A child window whose own "Color / Finish" group lacks "Staining mode" takes
                    ' the question from its parent instead.
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", QG, Q2_ColorFinish_Stainingmode)
                End If
            End If

            If Q2_ColorFinish_Stainingmode IsNot Nothing Then
                QV2_ColorFinish_StainingmodeAnswer = Q2_ColorFinish_Stainingmode.CurrentAnswerBackendName
            End If

        End Sub


        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' InitQuestions1 is the only Init call, and it reads the field just assigned.
            InitQuestions1()
        End Sub
    End Class
#End Region

#Region "WindowInfo_WNRCE57 class"
    ''' <summary>
    ''' The largest snapshot: series ID, base type text, many flag pairs that keep their initial
    ''' values, and the "Glazing Method" answer from the "Glass" group.
    ''' </summary>
    Private Class WindowInfo_WNRCE57
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public sBasePType As String ' = [AWindow].BaseProductType
        Public CFNotSet_AcI873CMTO As Boolean = True
        Public CF_AcI873CMTO As Boolean
        Public CFNotSet_AcI873Cgto As Boolean = True
        Public CF_AcI873Cgto As Boolean
        Public CFNotSet_A133I755Cgto As Boolean = True
        Public CF_A133I755Cgto As Boolean
        Public CFNotSet_A133I755Cmto As Boolean = True
        Public CF_A133I755Cmto As Boolean
        Public CFNotSet_A134I755Cgto As Boolean = True
        Public CF_A134I755Cgto As Boolean
        Public CFNotSet_A134I755Cmto As Boolean = True
        Public CF_A134I755Cmto As Boolean
        Public CFNotSet_A135I755Cgto As Boolean = True
        Public CF_A135I755Cgto As Boolean
        Public CFNotSet_A135I755Cmto As Boolean = True
        Public CF_A135I755Cmto As Boolean
        Public CFNotSet_A176I755Cgto As Boolean = True
        Public CF_A176I755Cgto As Boolean
        Public CFNotSet_A176I755Cmto As Boolean = True
        Public CF_A176I755Cmto As Boolean
        Public CFNotSet_A177I755Cgto As Boolean = True
        Public CF_A177I755Cgto As Boolean
        Public CFNotSet_A177I755Cmto As Boolean = True
        Public CF_A177I755Cmto As Boolean
        Public CFNotSet_A178I755Cgto As Boolean = True
        Public CF_A178I755Cgto As Boolean
        Public CFNotSet_A178I755Cmto As Boolean = True
        Public CF_A178I755Cmto As Boolean
        Public CFNotSet_A179I755Cgto As Boolean = True
        Public CF_A179I755Cgto As Boolean
        Public CFNotSet_A179I755Cmto As Boolean = True
        Public CF_A179I755Cmto As Boolean
        Public CFNotSet_A180I755Cgto As Boolean = True
        Public CF_A180I755Cgto As Boolean
        Public CFNotSet_A180I755Cmto As Boolean = True
        Public CF_A180I755Cmto As Boolean
        Public CFNotSet_A181I755Cgto As Boolean = True
        Public CF_A181I755Cgto As Boolean
        Public CFNotSet_A181I755Cmto As Boolean = True
        Public CF_A181I755Cmto As Boolean
        Public CFNotSet_A182I755Cgto As Boolean = True
        Public CF_A182I755Cgto As Boolean
        Public CFNotSet_A182I755Cmto As Boolean = True
        Public CF_A182I755Cmto As Boolean
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainExteriorRow As Boolean
        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <WeltaRia.JitInPKCaching()> _
        Private Sub InitOtherFields() ' This is an init method for other fields not Questions or Dimensions
            If oWindow Is Nothing Then Return
            iSeriesID = oWindow.SeriesID
            sBasePType = CType(oWindow.BaseProductType, System.Enum).ToString
        End Sub


        <WeltaRia.JitInPKCaching()> _
        Private Sub InitQuestions1() ' This is an init method for Questions
            If oWindow Is Nothing Then Return

            ' The "Glass" group is tried on this window first; if it or its "Glazing Method"
            ' question is missing, the parent is searched.
            Group1_Glass = oWindow.QuestionGroups.Item("Glass")

            If Group1_Glass IsNot Nothing Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions.Item("Glazing Method")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim QG As WeltaRia.QuestionGroup = Nothing
                If Q2_Glass_GlazingMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", QG, Q2_Glass_GlazingMethod)
                End If
            End If

            ' The answer is read once here, so a later change of glazing method is seen only by a
            ' newly built object.
            If Q2_Glass_GlazingMethod IsNot Nothing Then
                QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName
            End If

        End Sub


        ''' <summary>
        ''' oWindow is stored before InitOtherFields and InitQuestions1 so both find the window;
        ''' with Nothing, all fields keep their declared defaults.
        ''' </summary>
        <WeltaRia.JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
#End Region

End Class 'END CLASS DEFINITION GeneratedScript_BillOfMaterials
