' Each nested class takes an AWindow and copies a fixed set of its configuration values into
' public fields: a series id or a product type, answers to named questions, or named dimensions.
' Each constructor stores the window first and then calls its Init methods in a fixed order. A
' question is looked up in the window's own group first, and the parent window's FindQuestion is
' tried only when that lookup leaves the field Nothing. Answers are copied as backend-name strings
' once, during construction, and nothing here refreshes them. A Nothing window leaves every field
' at its default: Nothing, 0, or -1 for dimensions.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Class Declarations WNumber 758 of 800"

    Partial Private Class WindowInfo_WNAIV888

        ''' <summary>
        ''' Starts as the ProductTypes member whose underlying value is 0, so a reader cannot tell
        ''' "never assigned" apart from a real type with that value.
        ''' </summary>
        Public iBasePType As ProductTypes = CType(0, ProductTypes)
        ''' <summary>
        ''' The constructor stores the window and then runs four initialisers in sequence, with
        ''' InitQuestions3 last; each one reads only the window and its parent, so none depends on
        ''' another's results.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' This assignment must come first, because every Init method exits straight away when
            ' oWindow is Nothing and would then fill nothing.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
        End Sub
        ''' <summary>
        ''' Resolves the "Operating Panel (Exterior View)" question of the "Unit Type" group and
        ''' caches its current answer, trying the window's own group before its parent.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions3()
            ' With no window, the group, question and answer fields all stay Nothing.
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group6_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Me.Group6_UnitType IsNot Nothing Then
                ' Runs only when the group lookup gave a non-Nothing group. If the group exists
                ' but lacks this question, the field stays Nothing and the parent fallback below
                ' gets a chance.
                Me.Q7_UnitType_OperatingPanelExteriorView = Me.Group6_UnitType.Questions.Item("Operating Panel (Exterior View)")
            End If
            ' Only windows with a parent get the fallback; for a window without one, a missing
            ' question simply leaves the answer Nothing.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                ' Passed as the group argument of FindQuestion and then discarded; only the
                ' question result is kept.
                Dim junk2 As QuestionGroup = Nothing
                ' The Is Nothing guard makes a local hit win: the parent is searched, by group
                ' name and question name, only when the window's own lookup found nothing.
                If Me.Q7_UnitType_OperatingPanelExteriorView Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", junk2, Me.Q7_UnitType_OperatingPanelExteriorView)
            End If
            ' When neither the window nor its parent supplies the question, the answer string
            ' stays Nothing, so consumers must treat Nothing as "no answer available".
            If Me.Q7_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                ' The backend name is read once here. A later change to the question's answer does
                ' not update this string.
                Me.QV7_UnitType_OperatingPanelExteriorViewAnswer = Me.Q7_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Captures the window's series id plus three colour answers: two from "Base Color" and one
    ''' from "Color / Finish".
    ''' </summary>
    Private Class WindowInfo_WNAIV886

        Public oWindow As AWindow

        ''' <summary>
        ''' Left at 0 when the window is Nothing, because InitOtherFields exits before reading
        ''' SeriesID.
        ''' </summary>
        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        ''' <summary>
        ''' Each Qn field holds a resolved Question and the matching QVn field holds its answer
        ''' backend name; the numbers only pair a question with its answer and group.
        ''' </summary>
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q5_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV5_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ''' <summary>
        ''' Fetches the "Base Color" group once and resolves both of its questions from it, so one
        ''' missing group leaves both questions to the parent fallback.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Me.Group1_BaseColor IsNot Nothing Then
                ' The group and the question share the name "Base Color". The first key selects
                ' the group and the second selects the question inside it.
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions.Item("Base Color")
                Me.Q5_BaseColor_ExteriorAluminumBaseColor = Me.Group1_BaseColor.Questions.Item("Exterior Aluminum Base Color")
            End If
            ' The two fallbacks are independent: if only one question was found locally, only the
            ' other is searched in the parent.
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                ' Both calls below share junk2. Its value after the second call reflects only that
                ' call, and nothing reads it either way.
                If Me.Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", junk2, Me.Q2_BaseColor_BaseColor)
                If Me.Q5_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", junk2, Me.Q5_BaseColor_ExteriorAluminumBaseColor)
            End If
            ' Each answer is copied only for a question that was actually resolved; otherwise that
            ' answer string stays Nothing.
            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Me.Q5_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                Me.QV5_BaseColor_ExteriorAluminumBaseColorAnswer = Me.Q5_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_Paint As Question
        Public QV4_ColorFinish_PaintAnswer As String
        ''' <summary>
        ''' Same lookup-then-fallback sequence as InitQuestions1, for the single "Paint" question of
        ''' "Color / Finish".
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            ' The group key "Color / Finish" is used literally, slash and spaces included, and
            ' must match the group name exactly for the local lookup to succeed.
            Me.Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Me.Group3_ColorFinish IsNot Nothing Then
                Me.Q4_ColorFinish_Paint = Me.Group3_ColorFinish.Questions.Item("Paint")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q4_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", junk2, Me.Q4_ColorFinish_Paint)
            End If
            If Me.Q4_ColorFinish_Paint IsNot Nothing Then
                Me.QV4_ColorFinish_PaintAnswer = Me.Q4_ColorFinish_Paint.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Stores the window, then reads the series id, then the colour questions. Every Init call
        ''' depends on oWindow already being set.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Holds exactly the same fields and follows the same lookup and fallback order as
    ''' WindowInfo_WNAIV886, so a change to one is not reflected in the other.
    ''' </summary>
    Private Class WindowInfo_WNAIV887

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Stays 0 when the window is Nothing.
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q5_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV5_BaseColor_ExteriorAluminumBaseColorAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            ' When this group is missing, both Base Color questions depend entirely on the parent
            ' window's FindQuestion.
            Me.Group1_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Me.Group1_BaseColor IsNot Nothing Then
                Me.Q2_BaseColor_BaseColor = Me.Group1_BaseColor.Questions.Item("Base Color")
                Me.Q5_BaseColor_ExteriorAluminumBaseColor = Me.Group1_BaseColor.Questions.Item("Exterior Aluminum Base Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                ' The parent is asked for "Base Color" / "Base Color" only when the local lookup
                ' left the field Nothing.
                If Me.Q2_BaseColor_BaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", junk2, Me.Q2_BaseColor_BaseColor)
                If Me.Q5_BaseColor_ExteriorAluminumBaseColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", junk2, Me.Q5_BaseColor_ExteriorAluminumBaseColor)
            End If
            If Me.Q2_BaseColor_BaseColor IsNot Nothing Then
                Me.QV2_BaseColor_BaseColorAnswer = Me.Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Me.Q5_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                Me.QV5_BaseColor_ExteriorAluminumBaseColorAnswer = Me.Q5_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_Paint As Question
        Public QV4_ColorFinish_PaintAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            ' A missing "Color / Finish" group leaves the "Paint" question to the parent fallback.
            Me.Group3_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Me.Group3_ColorFinish IsNot Nothing Then
                Me.Q4_ColorFinish_Paint = Me.Group3_ColorFinish.Questions.Item("Paint")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q4_ColorFinish_Paint Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", junk2, Me.Q4_ColorFinish_Paint)
            End If
            If Me.Q4_ColorFinish_Paint IsNot Nothing Then
                Me.QV4_ColorFinish_PaintAnswer = Me.Q4_ColorFinish_Paint.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' The construction order here matches WindowInfo_WNAIV886: window, then series id, then
        ''' InitQuestions1 and InitQuestions2.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Keeps only the window reference and its series id. Several classes below share this exact
    ''' shape.
    ''' </summary>
    Private Class WindowInfo_WNAIV747

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Left at 0 when no window is supplied.
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Same shape as WindowInfo_WNAIV747: window plus series id, with no question or dimension
    ''' lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV746

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window plus series id only, filled by a single InitOtherFields call in the constructor.
    ''' </summary>
    Private Class WindowInfo_WNAIV749

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window plus series id only. A Nothing window leaves iSeriesID at 0.
    ''' </summary>
    Private Class WindowInfo_WNAIV748

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window plus series id only, built the same way as the classes above.
    ''' </summary>
    Private Class WindowInfo_WNAIV630

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window plus series id only.
    ''' </summary>
    Private Class WindowInfo_WNAIV761

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window plus series id only.
    ''' </summary>
    Private Class WindowInfo_WNAIV759

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window plus series id only.
    ''' </summary>
    Private Class WindowInfo_WNAIV742

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window plus series id only.
    ''' </summary>
    Private Class WindowInfo_WNAIV741

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Window plus series id only.
    ''' </summary>
    Private Class WindowInfo_WNAIV757

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the series id, the "Product Branding" answer from "Unit Type", and the "Door Model"
    ''' answer from "Garden".
    ''' </summary>
    Private Class WindowInfo_WNAIV806

        Public oWindow As AWindow

        Public iSeriesID As Integer
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
        End Sub
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Me.Group1_UnitType IsNot Nothing Then
                Me.Q2_UnitType_ProductBranding = Me.Group1_UnitType.Questions.Item("Product Branding")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q2_UnitType_ProductBranding Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", junk2, Me.Q2_UnitType_ProductBranding)
            End If
            If Me.Q2_UnitType_ProductBranding IsNot Nothing Then
                Me.QV2_UnitType_ProductBrandingAnswer = Me.Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_Garden As QuestionGroup
        Public Q4_Garden_DoorModel As Question
        Public QV4_Garden_DoorModelAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group3_Garden = oWindow.QuestionGroups.Item("Garden")
            If Me.Group3_Garden IsNot Nothing Then
                Me.Q4_Garden_DoorModel = Me.Group3_Garden.Questions.Item("Door Model")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q4_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", junk2, Me.Q4_Garden_DoorModel)
            End If
            If Me.Q4_Garden_DoorModel IsNot Nothing Then
                Me.QV4_Garden_DoorModelAnswer = Me.Q4_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' Runs the series-id read and both question lookups in order, after the window is stored.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the window's product type rather than its series id, plus the "Garden" / "Door
    ''' Model" answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV808

        Public oWindow As AWindow

        ''' <summary>
        ''' Keeps the 0-valued ProductTypes member when the window is Nothing, because
        ''' InitOtherFields returns before reading ProductType.
        ''' </summary>
        Public iPType As ProductTypes = CType(0, ProductTypes)

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_Garden = oWindow.QuestionGroups.Item("Garden")
            If Me.Group1_Garden IsNot Nothing Then
                Me.Q2_Garden_DoorModel = Me.Group1_Garden.Questions.Item("Door Model")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q2_Garden_DoorModel Is Nothing Then oWindow.ParentWindow.FindQuestion("Garden", "Door Model", junk2, Me.Q2_Garden_DoorModel)
            End If
            If Me.Q2_Garden_DoorModel IsNot Nothing Then
                Me.QV2_Garden_DoorModelAnswer = Me.Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Keeps only the window and its product type, with no question lookups.
    ''' </summary>
    Private Class WindowInfo_WNAIV809

        Public oWindow As AWindow

        Public iPType As ProductTypes = CType(0, ProductTypes)

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Copied once during construction, so a later change to the window's product type is
            ' not reflected here.
            iPType = oWindow.ProductType
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub
    End Class
    ''' <summary>
    ''' Captures two named dimensions of the window and their numeric values, rather than question
    ''' answers.
    ''' </summary>
    Private Class WindowInfo_WNAIV828

        Public oWindow As AWindow

        Public D1_CallWidthFree As Dimension
        ''' <summary>
        ''' -1 is the "not found" marker. If "Call Width" is absent the value stays -1, which keeps
        ''' a missing dimension distinct from a real width of 0.
        ''' </summary>
        Public DV1_CallWidthValue As Single = -1
        Public D2_CallHeightFree As Dimension
        Public DV2_CallHeightValue As Single = -1

        <JitInPKCaching()>
        Private Sub InitDimensions()
            If Me.oWindow Is Nothing Then Exit Sub
            ' The field itself is passed as the target of FindDimension. The null check after it
            ' decides whether a value is copied. This method makes no parent-window lookup for
            ' dimensions.
            Me.oWindow.FindDimension("Call Width", Me.D1_CallWidthFree)
            If Me.D1_CallWidthFree IsNot Nothing Then
                Me.DV1_CallWidthValue = Me.D1_CallWidthFree.Value
            End If
            ' Handled independently of the width: for example, a window with a width but no "Call
            ' Height" ends with DV1 set to the width and DV2 still -1.
            Me.oWindow.FindDimension("Call Height", Me.D2_CallHeightFree)
            If Me.D2_CallHeightFree IsNot Nothing Then
                Me.DV2_CallHeightValue = Me.D2_CallHeightFree.Value
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitDimensions()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the glass-family answers for the door panel and the sidelite panel. It reads no
    ''' series id or product type.
    ''' </summary>
    Private Class WindowInfo_WNAIV934

        Public oWindow As AWindow

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Me.Group1_DoorPanel IsNot Nothing Then
                Me.Q2_DoorPanel_DoorGlassFamily = Me.Group1_DoorPanel.Questions.Item("Door Glass Family")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", junk2, Me.Q2_DoorPanel_DoorGlassFamily)
            End If
            If Me.Q2_DoorPanel_DoorGlassFamily IsNot Nothing Then
                Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Me.Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Me.Group3_SidelitePanel IsNot Nothing Then
                Me.Q4_SidelitePanel_SideliteGlassFamily = Me.Group3_SidelitePanel.Questions.Item("Sidelite Glass Family")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", junk2, Me.Q4_SidelitePanel_SideliteGlassFamily)
            End If
            If Me.Q4_SidelitePanel_SideliteGlassFamily IsNot Nothing Then
                Me.QV4_SidelitePanel_SideliteGlassFamilyAnswer = Me.Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub
        ''' <summary>
        ''' There is no InitOtherFields call here, because this class keeps no series id or product
        ''' type.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the staining-mode and stain-colour answers from the "Color / Finish" group.
    ''' </summary>
    Private Class WindowInfo_WNAIV694

        Public oWindow As AWindow

        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_Stainingmode As Question
        Public QV2_ColorFinish_StainingmodeAnswer As String
        Public Q3_ColorFinish_StainColor As Question
        Public QV3_ColorFinish_StainColorAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_Stainingmode = Me.Group1_ColorFinish.Questions.Item("Staining mode")
                ' Runs only when the group was found. A missing group sends both questions to the
                ' parent fallback.
                Me.Q3_ColorFinish_StainColor = Me.Group1_ColorFinish.Questions.Item("Stain Color")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q2_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", junk2, Me.Q2_ColorFinish_Stainingmode)
                If Me.Q3_ColorFinish_StainColor Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Stain Color", junk2, Me.Q3_ColorFinish_StainColor)
            End If
            If Me.Q2_ColorFinish_Stainingmode IsNot Nothing Then
                Me.QV2_ColorFinish_StainingmodeAnswer = Me.Q2_ColorFinish_Stainingmode.CurrentAnswerBackendName
            End If
            If Me.Q3_ColorFinish_StainColor IsNot Nothing Then
                Me.QV3_ColorFinish_StainColorAnswer = Me.Q3_ColorFinish_StainColor.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    ''' <summary>
    ''' Captures the staining-kit quantity and the staining mode from "Color / Finish".
    ''' </summary>
    Private Class WindowInfo_WNAIV695

        Public oWindow As AWindow

        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_StainingKitQuantity As Question
        ''' <summary>
        ''' The quantity is kept as the answer's backend-name string, not as a number, so any
        ''' arithmetic needs a conversion first.
        ''' </summary>
        Public QV2_ColorFinish_StainingKitQuantityAnswer As String
        Public Q3_ColorFinish_Stainingmode As Question
        Public QV3_ColorFinish_StainingmodeAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Me.Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_StainingKitQuantity = Me.Group1_ColorFinish.Questions.Item("Staining Kit Quantity")
                Me.Q3_ColorFinish_Stainingmode = Me.Group1_ColorFinish.Questions.Item("Staining mode")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                ' Each fallback runs only for its own still-Nothing field. If the local group had
                ' "Staining mode" but not the quantity, only the quantity is searched in the
                ' parent.
                If Me.Q2_ColorFinish_StainingKitQuantity Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining Kit Quantity", junk2, Me.Q2_ColorFinish_StainingKitQuantity)
                If Me.Q3_ColorFinish_Stainingmode Is Nothing Then oWindow.ParentWindow.FindQuestion("Color / Finish", "Staining mode", junk2, Me.Q3_ColorFinish_Stainingmode)
            End If
            If Me.Q2_ColorFinish_StainingKitQuantity IsNot Nothing Then
                Me.QV2_ColorFinish_StainingKitQuantityAnswer = Me.Q2_ColorFinish_StainingKitQuantity.CurrentAnswerBackendName
            End If
            If Me.Q3_ColorFinish_Stainingmode IsNot Nothing Then
                Me.QV3_ColorFinish_StainingmodeAnswer = Me.Q3_ColorFinish_Stainingmode.CurrentAnswerBackendName
            End If
        End Sub
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub
    End Class
    Partial Private Class WindowInfo_WNAIV426

        Public oWindow As AWindow

        ''' <summary>
        ''' These Boolean fields start as False, and neither Init method below assigns them.
        ''' </summary>
        Public CF_A11I481Cas As Boolean
        Public CF_A11I482Cas As Boolean
        Public CF_A11I483Cas As Boolean
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_PVCMultipurposemoulding As Question
        Public QV2_Frame_PVCMultipurposemouldingAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Me.Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_PVCMultipurposemoulding = Me.Group1_Frame.Questions.Item("PVC Multipurpose moulding")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                If Me.Q2_Frame_PVCMultipurposemoulding Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "PVC Multipurpose moulding", junk2, Me.Q2_Frame_PVCMultipurposemoulding)
            End If
            ' The answer string stays Nothing when neither the window nor its parent has the
            ' question.
            If Me.Q2_Frame_PVCMultipurposemoulding IsNot Nothing Then
                Me.QV2_Frame_PVCMultipurposemouldingAnswer = Me.Q2_Frame_PVCMultipurposemoulding.CurrentAnswerBackendName
            End If
        End Sub
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_MastergrainFrame As Question
        Public QV4_UnitType_MastergrainFrameAnswer As String
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Me.Group3_UnitType IsNot Nothing Then
                Me.Q4_UnitType_MastergrainFrame = Me.Group3_UnitType.Questions.Item("Mastergrain Frame")
            End If
            If Me.oWindow.ParentWindow IsNot Nothing Then
                Dim junk2 As QuestionGroup = Nothing
                ' The parent is searched only when the local lookup left the field Nothing, so a
                ' local question always takes precedence.
                If Me.Q4_UnitType_MastergrainFrame Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", junk2, Me.Q4_UnitType_MastergrainFrame)
            End If
            If Me.Q4_UnitType_MastergrainFrame IsNot Nothing Then
                ' The answer is copied once. Later answer changes on the question do not update
                ' this string.
                Me.QV4_UnitType_MastergrainFrameAnswer = Me.Q4_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
        End Sub
    End Class
#End Region

End Class
