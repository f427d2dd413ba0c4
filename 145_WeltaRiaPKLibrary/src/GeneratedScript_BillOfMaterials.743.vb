' Reads values off a window object into fields of small nested holder classes inside the
' bill-of-materials class: series and product identifiers, the backend names of selected question
' answers, and one dimension value. Each holder's constructor stores the AWindow and then runs its
' Init routines in a fixed sequence. Every routine exits at once when the window is Nothing, so a
' holder built from Nothing keeps its field defaults. A question is looked up first through the
' window's own named group and then, if still missing, through a search on the parent window. Its
' current backend answer name is then copied into a string field. The values are snapshots taken
' at construction, and no routine here refreshes them later.
Imports WeltaRia.ProductTypes
Imports WeltaRia.ComponentTypes
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPC472

        ''' <summary>
        ''' Each CFNotSet_ flag starts as True, and no step in this constructor assigns it. Because
        ''' the fields are public, only a caller that sets them can change that starting value.
        ''' </summary>
        Public CFNotSet_AcI820Cms As Boolean = True
        Public CFNotSet_AcI821Cfx As Boolean = True
        Public CFNotSet_StockPartEndsWith285PPSSFX As Boolean = True
        Public CFNotSet_StockPartSartsWith285R As Boolean = True
        Public CFNotSet_StockPartEndsWith285PSF As Boolean = True
        ''' <summary>
        ''' The value -1.0F sits below any real reading and so acts as a marker. In
        ''' WindowInfo_WNPC448 the matching field is overwritten only when the Call Height dimension
        ''' exists, so -1.0F there means the dimension was not found.
        ''' </summary>
        Public DV3_CallHeightValue As Single = -1.0F

        ''' <summary>
        ''' oWindow must be assigned before the Init calls, because each Init routine reads
        ''' Me.oWindow and returns early when it is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitDimensions()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the Base Color answer for one window. WindowInfo_WNPC463 and WindowInfo_WNPC461
    ''' declare the same members and run the same lookup.
    ''' </summary>
    Private Class WindowInfo_WNPC462
        Public oWindow As AWindow

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Resolves the Base Color question in two stages. First it tries the window's own Base
        ''' Color group. Then, only if that gave nothing and a parent window exists, it calls
        ''' ParentWindow.FindQuestion with the same group and question names. For example, a child
        ''' window without the group leaves Group1_BaseColor Nothing, the parent search runs, and if
        ''' that search finds the question its answer is still captured below.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_BaseColor = Me.oWindow.QuestionGroups("Base Color")

            ' The group indexer can yield Nothing, so the question is read from it only when the
            ' group exists. Otherwise the question field stays Nothing and the parent fallback
            ' decides.
            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions("Base Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                ' qgDummy only receives the group the parent search reports. That group is
                ' discarded, and Group1_BaseColor keeps whatever the window itself returned.
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_BaseColor_BaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qgDummy, Me.Q2_BaseColor_BaseColor)
                End If
            End If


            ' The answer field stays Nothing when neither lookup found the question.
            ' CurrentAnswerBackendName is read only here, so an answer changed after construction
            ' is not seen by this object.
            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The constructor runs only the Base Color lookup, so this holder carries no series or
        ''' product identifiers.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the Base Color answer for one window, using the same two-stage lookup as
    ''' WindowInfo_WNPC462.
    ''' </summary>
    Private Class WindowInfo_WNPC463
        Public oWindow As AWindow

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Window group first, then the parent search when the question is still Nothing. The
        ''' answer is copied only when one of the two lookups found the question.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_BaseColor = Me.oWindow.QuestionGroups("Base Color")

            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions("Base Color")
            End If

            ' The parent search is skipped for a top-level window. In that case a window lacking
            ' the Base Color group ends with both the question and its answer left at Nothing.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_BaseColor_BaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qgDummy, Me.Q2_BaseColor_BaseColor)
                End If
            End If


            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow is stored before InitQuestions1 runs, because InitQuestions1 reads oWindow and
        ''' returns early when it is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Caches identifiers and three answers for one window: Base Color, Operating Panel (Exterior
    ''' View) and Lock Type. Each is read once, at construction.
    ''' </summary>
    Private Class WindowInfo_WNPC466
        Public oWindow As AWindow

        Public iSeriesID As Integer
        ''' <summary>
        ''' The product types start at the enum's zero value. They keep it when oWindow is Nothing,
        ''' because InitOtherFields then returns before assigning them.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)
        Public iBasePType As ProductTypes = CType(0, ProductTypes)

        ''' <summary>
        ''' Each CF_ field is paired with a CFNotSet_ flag that starts True, and the CF_ field
        ''' itself starts False. None of the Init routines in this class assigns either field of a
        ''' pair.
        ''' </summary>
        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CF_AcI1038CRen As Boolean

        Public CFNotSet_AcI819Cms As Boolean = True
        Public CF_AcI819Cms As Boolean

        Public CFNotSet_StockPartSartsWith286R As Boolean = True
        Public CF_StockPartSartsWith286R As Boolean

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_OperatingPanelExteriorView As Question
        Public QV4_UnitType_OperatingPanelExteriorViewAnswer As String
        Public Group5_Hardware As QuestionGroup
        Public Q6_Hardware_LockType As Question
        Public QV6_Hardware_LockTypeAnswer As String

        ''' <summary>
        ''' Copies SeriesID, ProductType and BaseProductType straight from the window. No parent
        ''' fallback applies here, unlike the question lookups.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.iPType = Me.oWindow.ProductType
            Me.iBasePType = Me.oWindow.BaseProductType


        End Sub

        ''' <summary>
        ''' Base Color lookup: the window's group first, then the parent window only if the question
        ''' is still missing. The answer is copied afterwards.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_BaseColor = Me.oWindow.QuestionGroups("Base Color")

            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions("Base Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_BaseColor_BaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qgDummy, Me.Q2_BaseColor_BaseColor)
                End If
            End If


            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Finds Operating Panel (Exterior View) in the Unit Type group. It falls back to the
        ''' parent window under the same group and question names.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")

            If Me.Group3_UnitType IsNot Nothing Then
                Me.Q4_UnitType_OperatingPanelExteriorView = Me.Group3_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            ' The fallback needs a parent window and a question that is still Nothing. A question
            ' the window's own group already provided is never replaced by the parent's copy.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q4_UnitType_OperatingPanelExteriorView Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", qgDummy, Me.Q4_UnitType_OperatingPanelExteriorView)
                End If
            End If


            If Me.Q4_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                Me.QV4_UnitType_OperatingPanelExteriorViewAnswer = Me.Q4_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Finds Lock Type in the Hardware group, with the same parent fallback and answer capture
        ''' as the other question routines.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group5_Hardware = Me.oWindow.QuestionGroups("Hardware")

            If Me.Group5_Hardware IsNot Nothing Then
                Me.Q6_Hardware_LockType = Me.Group5_Hardware.Questions("Lock Type")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q6_Hardware_LockType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", qgDummy, Me.Q6_Hardware_LockType)
                End If
            End If


            ' QV6_Hardware_LockTypeAnswer remains Nothing when no window in the lookup had a Lock
            ' Type question.
            If Me.Q6_Hardware_LockType IsNot Nothing Then
                Me.QV6_Hardware_LockTypeAnswer = Me.Q6_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Each Init routine reads only oWindow and writes its own set of fields. Their order among
        ''' themselves therefore does not change the results; only the assignment of oWindow must
        ''' come first.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the same identifiers and the same three answers as WindowInfo_WNPC466. Here Hardware
    ''' is group 3 and Unit Type is group 5, and the CF_ and CFNotSet_ pairs carry different names.
    ''' </summary>
    Private Class WindowInfo_WNPC467
        Public oWindow As AWindow

        Public iSeriesID As Integer
        Public iPType As ProductTypes = CType(0, ProductTypes)
        Public iBasePType As ProductTypes = CType(0, ProductTypes)

        ''' <summary>
        ''' Each CFNotSet_ flag starts True and each CF_ field starts False. The Init routines below
        ''' leave both untouched.
        ''' </summary>
        Public CFNotSet_AcI1038CRen As Boolean = True
        Public CF_AcI1038CRen As Boolean

        Public CFNotSet_AcI820Cms As Boolean = True
        Public CF_AcI820Cms As Boolean

        Public CFNotSet_StockPartSartsWith285R As Boolean = True
        Public CF_StockPartSartsWith285R As Boolean

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Group3_Hardware As QuestionGroup
        Public Q4_Hardware_LockType As Question
        Public QV4_Hardware_LockTypeAnswer As String
        Public Group5_UnitType As QuestionGroup
        Public Q6_UnitType_OperatingPanelExteriorView As Question
        Public QV6_UnitType_OperatingPanelExteriorViewAnswer As String

        ''' <summary>
        ''' Copies series ID and both product types from the window. When oWindow is Nothing they
        ''' stay at 0 and at the enum's zero value.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.iPType = Me.oWindow.ProductType
            Me.iBasePType = Me.oWindow.BaseProductType


        End Sub

        ''' <summary>
        ''' Base Color lookup with parent fallback, identical in steps to the other holders.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_BaseColor = Me.oWindow.QuestionGroups("Base Color")

            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions("Base Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_BaseColor_BaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qgDummy, Me.Q2_BaseColor_BaseColor)
                End If
            End If


            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Lock Type is searched in Hardware on the window, then on the parent window, before its
        ''' backend answer name is copied.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group3_Hardware = Me.oWindow.QuestionGroups("Hardware")

            If Me.Group3_Hardware IsNot Nothing Then
                Me.Q4_Hardware_LockType = Me.Group3_Hardware.Questions("Lock Type")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q4_Hardware_LockType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Hardware", "Lock Type", qgDummy, Me.Q4_Hardware_LockType)
                End If
            End If


            If Me.Q4_Hardware_LockType IsNot Nothing Then
                Me.QV4_Hardware_LockTypeAnswer = Me.Q4_Hardware_LockType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Operating Panel (Exterior View) is searched in Unit Type on the window, then on the
        ''' parent window, before its answer is copied.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions3()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group5_UnitType = Me.oWindow.QuestionGroups("Unit Type")

            If Me.Group5_UnitType IsNot Nothing Then
                Me.Q6_UnitType_OperatingPanelExteriorView = Me.Group5_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q6_UnitType_OperatingPanelExteriorView Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", qgDummy, Me.Q6_UnitType_OperatingPanelExteriorView)
                End If
            End If


            If Me.Q6_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                Me.QV6_UnitType_OperatingPanelExteriorViewAnswer = Me.Q6_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The routines run in the order InitOtherFields, InitQuestions1, InitQuestions2,
        ''' InitQuestions3. Each writes separate fields, so oWindow is the only shared input.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitQuestions3()
        End Sub
    End Class


    ''' <summary>
    ''' Caches only the series ID of one window.
    ''' </summary>
    Private Class WindowInfo_WNPC468
        Public oWindow As AWindow

        Public iSeriesID As Integer

        ''' <summary>
        ''' iSeriesID stays 0 when no window was supplied, because the early exit skips the copy.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.iSeriesID = Me.oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' The constructor needs nothing besides InitOtherFields, since this holder reads no
        ''' questions.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the series ID and three answers for one window. Paint and Exterior Color come from
    ''' the Color / Finish group, and Exterior Aluminum Base Color from the Base Color group.
    ''' </summary>
    Private Class WindowInfo_WNPC453
        Public oWindow As AWindow

        Public iSeriesID As Integer
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q5_ColorFinish_ExteriorColor As Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String
        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String


        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.iSeriesID = Me.oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Reads two questions from one group. Both lookups succeed or fail together on the window,
        ''' but each falls back to the parent on its own.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")

            ' If the Color / Finish group is missing, neither question is set here, and both go on
            ' to the parent search.
            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_Paint = Me.Group1_ColorFinish.Questions("Paint")
                Me.Q5_ColorFinish_ExteriorColor = Me.Group1_ColorFinish.Questions("Exterior Color")
            End If

            ' Each missing question is searched separately. If the window's group has Paint but
            ' not Exterior Color, only Exterior Color is requested from the parent.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                ' One qgDummy serves both FindQuestion calls. The group value it receives is never
                ' used, so reusing it does not affect either question.
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_ColorFinish_Paint Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qgDummy, Me.Q2_ColorFinish_Paint)
                End If
                If Me.Q5_ColorFinish_ExteriorColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qgDummy, Me.Q5_ColorFinish_ExteriorColor)
                End If
            End If


            ' Each answer is copied only for a question that was found. With Paint found and
            ' Exterior Color missing, QV2 gets a value and QV5 stays Nothing.
            If Me.Q2_ColorFinish_Paint IsNot Nothing Then
                Me.QV2_ColorFinish_PaintAnswer = Me.Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Me.Q5_ColorFinish_ExteriorColor IsNot Nothing Then
                Me.QV5_ColorFinish_ExteriorColorAnswer = Me.Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Looks for Exterior Aluminum Base Color in the Base Color group, falling back to the
        ''' parent window when it is absent.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group3_BaseColor = Me.oWindow.QuestionGroups("Base Color")

            If Me.Group3_BaseColor IsNot Nothing Then
                Me.Q4_BaseColor_ExteriorAluminumBaseColor = Me.Group3_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", qgDummy, Me.Q4_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If


            If Me.Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                Me.QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Me.Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The series ID, the Color / Finish answers and the Base Color answer are gathered in that
        ''' order. None of the routines depends on another's fields.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the Sill Finish answer from the Frame group for one window.
    ''' </summary>
    Private Class WindowInfo_WNPC457
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillFinish As Question
        Public QV2_Frame_SillFinishAnswer As String


        ''' <summary>
        ''' Frame group on the window first, then ParentWindow.FindQuestion for Frame / Sill Finish
        ''' when the question is still missing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_SillFinish = Me.Group1_Frame.Questions("Sill Finish")
            End If

            ' With no parent window and no Frame group, Q2_Frame_SillFinish and its answer stay
            ' Nothing.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_Frame_SillFinish Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", qgDummy, Me.Q2_Frame_SillFinish)
                End If
            End If


            If Me.Q2_Frame_SillFinish IsNot Nothing Then
                Me.QV2_Frame_SillFinishAnswer = Me.Q2_Frame_SillFinish.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow is stored first so that InitQuestions1 does not take its Nothing exit.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the series ID and the Sill Finish answer for one window. WindowInfo_WNPC458 has the
    ''' same members and steps.
    ''' </summary>
    Private Class WindowInfo_WNPC459
        Public oWindow As AWindow

        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillFinish As Question
        Public QV2_Frame_SillFinishAnswer As String

        ''' <summary>
        ''' Copies SeriesID, leaving 0 when the window is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.iSeriesID = Me.oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Sill Finish lookup with parent fallback, and the answer copied only when a question was
        ''' found.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_SillFinish = Me.Group1_Frame.Questions("Sill Finish")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_Frame_SillFinish Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", qgDummy, Me.Q2_Frame_SillFinish)
                End If
            End If


            If Me.Q2_Frame_SillFinish IsNot Nothing Then
                Me.QV2_Frame_SillFinishAnswer = Me.Q2_Frame_SillFinish.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' InitOtherFields and InitQuestions1 touch different fields, so their order does not
        ''' affect either result.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the series ID and the Sill Finish answer for one window, member for member like
    ''' WindowInfo_WNPC459.
    ''' </summary>
    Private Class WindowInfo_WNPC458
        Public oWindow As AWindow

        Public iSeriesID As Integer
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillFinish As Question
        Public QV2_Frame_SillFinishAnswer As String


        ''' <summary>
        ''' Copies SeriesID, leaving 0 when the window is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.iSeriesID = Me.oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Tries the Frame group first, then the parent window, and reads the backend answer name
        ''' only from a found question.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")

            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_SillFinish = Me.Group1_Frame.Questions("Sill Finish")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_Frame_SillFinish Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Finish", qgDummy, Me.Q2_Frame_SillFinish)
                End If
            End If


            If Me.Q2_Frame_SillFinish IsNot Nothing Then
                Me.QV2_Frame_SillFinishAnswer = Me.Q2_Frame_SillFinish.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' oWindow must be set before both Init calls, since each one checks it before reading
        ''' anything.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the Base Color answer for one window through the same lookup as WindowInfo_WNPC462.
    ''' </summary>
    Private Class WindowInfo_WNPC461
        Public oWindow As AWindow

        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        ''' <summary>
        ''' Window group first, then the parent search when the question is still Nothing. The
        ''' answer is left Nothing if both fail.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_BaseColor = Me.oWindow.QuestionGroups("Base Color")

            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions("Base Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_BaseColor_BaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", qgDummy, Me.Q2_BaseColor_BaseColor)
                End If
            End If


            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Only the question lookup runs, so this holder has no series or product fields.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Caches the series ID, the Color / Finish and Exterior Aluminum Base Color answers, and the
    ''' Call Height dimension of one window.
    ''' </summary>
    Private Class WindowInfo_WNPC448
        Public oWindow As AWindow

        Public iSeriesID As Integer
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q5_ColorFinish_ExteriorColor As Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String
        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String

        ''' <summary>
        ''' D6_CallHeightFree holds the dimension object and DV6_CallHeightValue a copy of its
        ''' value. The copy keeps -1.0F when no dimension is found.
        ''' </summary>
        Public D6_CallHeightFree As Dimension
        Public DV6_CallHeightValue As Single = -1.0F

        ''' <summary>
        ''' Copies SeriesID, leaving 0 when the window is Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.iSeriesID = Me.oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Paint and Exterior Color are read from one group on the window, and each falls back to
        ''' the parent independently.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")

            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_Paint = Me.Group1_ColorFinish.Questions("Paint")
                Me.Q5_ColorFinish_ExteriorColor = Me.Group1_ColorFinish.Questions("Exterior Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_ColorFinish_Paint Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qgDummy, Me.Q2_ColorFinish_Paint)
                End If
                If Me.Q5_ColorFinish_ExteriorColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qgDummy, Me.Q5_ColorFinish_ExteriorColor)
                End If
            End If


            If Me.Q2_ColorFinish_Paint IsNot Nothing Then
                Me.QV2_ColorFinish_PaintAnswer = Me.Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Me.Q5_ColorFinish_ExteriorColor IsNot Nothing Then
                Me.QV5_ColorFinish_ExteriorColorAnswer = Me.Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Exterior Aluminum Base Color is searched in Base Color on the window, then on the parent
        ''' window.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group3_BaseColor = Me.oWindow.QuestionGroups("Base Color")

            If Me.Group3_BaseColor IsNot Nothing Then
                Me.Q4_BaseColor_ExteriorAluminumBaseColor = Me.Group3_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", qgDummy, Me.Q4_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If


            If Me.Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                Me.QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Me.Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Looks up Call Height on the window itself only; unlike the question lookups, there is no
        ''' parent fallback. If FindDimension leaves D6_CallHeightFree Nothing, DV6_CallHeightValue
        ''' stays -1.0F. For example, a window whose Call Height is 36 ends with 36.0F, and one
        ''' without the dimension keeps -1.0F.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.oWindow.FindDimension("Call Height", Me.D6_CallHeightFree)

            If Me.D6_CallHeightFree IsNot Nothing Then
                ' The value is copied once, so a later change to the dimension is not reflected in
                ' DV6_CallHeightValue.
                Me.DV6_CallHeightValue = Me.D6_CallHeightFree.Value
            End If
        End Sub

        ''' <summary>
        ''' InitDimensions runs last but reads only oWindow, so moving it within the sequence would
        ''' not change the fields it sets.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)

            Me.oWindow = oWindow

            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
            Me.InitDimensions()
        End Sub
    End Class


    Partial Private Class WindowInfo_WNPC455
        ''' <summary>
        ''' oWindow is read by both question routines and must be set before they run.
        ''' </summary>
        Public oWindow As AWindow

        ''' <summary>
        ''' These fields hold the Color / Finish group with its Paint and Exterior Color questions
        ''' and answers, and the Base Color group with its Exterior Aluminum Base Color question and
        ''' answer.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Paint As Question
        Public QV2_ColorFinish_PaintAnswer As String
        Public Q5_ColorFinish_ExteriorColor As Question
        Public QV5_ColorFinish_ExteriorColorAnswer As String
        Public Group3_BaseColor As QuestionGroup
        Public Q4_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV4_BaseColor_ExteriorAluminumBaseColorAnswer As String


        ''' <summary>
        ''' Reads Paint and Exterior Color from Color / Finish, falling back to the parent window
        ''' for whichever is still Nothing. Each answer is copied only when its question was found.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group1_ColorFinish = Me.oWindow.QuestionGroups("Color / Finish")

            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_Paint = Me.Group1_ColorFinish.Questions("Paint")
                Me.Q5_ColorFinish_ExteriorColor = Me.Group1_ColorFinish.Questions("Exterior Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q2_ColorFinish_Paint Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", qgDummy, Me.Q2_ColorFinish_Paint)
                End If
                ' This check is independent of the Paint check above, so a Paint found on the
                ' window does not stop the parent search for Exterior Color.
                If Me.Q5_ColorFinish_ExteriorColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", qgDummy, Me.Q5_ColorFinish_ExteriorColor)
                End If
            End If


            If Me.Q2_ColorFinish_Paint IsNot Nothing Then
                Me.QV2_ColorFinish_PaintAnswer = Me.Q2_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Me.Q5_ColorFinish_ExteriorColor IsNot Nothing Then
                Me.QV5_ColorFinish_ExteriorColorAnswer = Me.Q5_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Reads Exterior Aluminum Base Color from the Base Color group, with the same parent
        ''' fallback. QV4 stays Nothing if neither window has that question.
        ''' </summary>
        <JitInPKCachingAttribute()> _
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then
                Exit Sub
            End If
            Me.Group3_BaseColor = Me.oWindow.QuestionGroups("Base Color")

            If Me.Group3_BaseColor IsNot Nothing Then
                Me.Q4_BaseColor_ExteriorAluminumBaseColor = Me.Group3_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim qgDummy As QuestionGroup = Nothing
                If Me.Q4_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", qgDummy, Me.Q4_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If


            If Me.Q4_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                Me.QV4_BaseColor_ExteriorAluminumBaseColorAnswer = Me.Q4_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

    End Class
End Class
