' Caches one configurator window per nested class, together with its series ID and the questions
' and current answers that later bill-of-materials code reads. Each WindowInfo class is built from
' one AWindow. Its constructor stores the window and, in all classes but WindowInfo_WNPC492, calls
' InitOtherFields to copy SeriesID; it then calls any InitQuestions methods the class has, each
' resolving one question group. A question is first looked up in the window's own group by name,
' and only when that yields Nothing is it sought on the parent window through FindQuestion, using
' the same group and question names. The CurrentAnswerBackendName of each question found is copied
' into its QV string field, so those strings are a snapshot taken at construction.
Option Strict Off

Imports System
Imports WeltaRia
Imports System.Text.RegularExpressions
Imports System.Math


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Class for WNPC499"

    Partial Private Class WindowInfo_WNPC499

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' This must be assigned before the Init calls below, because each of them returns at
            ' once when oWindow is Nothing. Building with a Nothing window therefore leaves every
            ' question and answer field Nothing.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            ' InitQuestions4 to InitQuestions6 each fill a separate group's fields (Screen, Unit
            ' Type, Frame). None of them reads a field another sets, so their relative order does
            ' not change what they store.
            InitQuestions4()
            InitQuestions5()
            InitQuestions6()
        End Sub

        ' Fields for this window's class.
        ''' <summary>
        ''' Holds ProductTypes 0 until something assigns it.
        ''' </summary>
        Public iBasePType As ProductTypes = 0
        ''' <summary>
        ''' Field initializers run before the constructor body, so both flags are already True when
        ''' the first InitQuestions call starts.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainExteriorRow As Boolean = True
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True

        ' Field for Q9
        ' Field for Q12
        ' Field for Q22
        ' Field for Q11
        ' Field for Q14

        ' Initialize questions of the Screen group.
        <JitInPKCaching()>
        Private Sub InitQuestions4()
            ' Each Init method repeats this guard so that it can run on its own. With no window
            ' there is nothing to look up, and the fields keep their defaults.
            If oWindow Is Nothing Then
                Return
            End If

            ' The group is looked up by its display name. The three question names below must
            ' match the window's names, and the same literals are passed again in the parent
            ' fallback, so a rename has to be made in both places.
            Group8_Screen = oWindow.QuestionGroups("Screen")
            ' When the group is absent, all three questions stay Nothing here and each one falls
            ' through to the parent-window search.
            If Group8_Screen IsNot Nothing Then
                Q9_Screen_ScreenSide = Group8_Screen.Questions("Screen Side")
                Q12_Screen_2Plus2PanelSetup = Group8_Screen.Questions("2Plus2 Panel Setup")
                Q22_Screen_LumaPanelSetup = Group8_Screen.Questions("Luma Panel Setup")
            End If

            ' This is the fallback for questions this window did not supply. For example, if the
            ' Screen group holds Screen Side but not Luma Panel Setup, only the Luma Panel Setup
            ' call below runs, and Q22 gets whatever FindQuestion puts into its last argument.
            If oWindow.ParentWindow IsNot Nothing Then
                ' This scratch group variable is handed to each FindQuestion call in this block.
                ' Nothing in this method reads it afterwards.
                Dim oGroup As QuestionGroup = Nothing
                ' The Is Nothing test keeps a question already found on this window from being
                ' replaced by a lookup on the parent.
                If Q9_Screen_ScreenSide Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Screen Side", oGroup, Q9_Screen_ScreenSide)
                End If
                If Q12_Screen_2Plus2PanelSetup Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "2Plus2 Panel Setup", oGroup, Q12_Screen_2Plus2PanelSetup)
                End If
                If Q22_Screen_LumaPanelSetup Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Screen", "Luma Panel Setup", oGroup, Q22_Screen_LumaPanelSetup)
                End If
            End If

            ' The answer is read once here, so QV9 does not follow later changes to the question's
            ' answer. A question found on neither window leaves its QV string Nothing.
            If Q9_Screen_ScreenSide IsNot Nothing Then
                QV9_Screen_ScreenSideAnswer = Q9_Screen_ScreenSide.CurrentAnswerBackendName
            End If
            If Q12_Screen_2Plus2PanelSetup IsNot Nothing Then
                QV12_Screen_2Plus2PanelSetupAnswer = Q12_Screen_2Plus2PanelSetup.CurrentAnswerBackendName
            End If
            ' Each answer is copied on its own test, so one missing question does not stop the
            ' others from being read.
            If Q22_Screen_LumaPanelSetup IsNot Nothing Then
                QV22_Screen_LumaPanelSetupAnswer = Q22_Screen_LumaPanelSetup.CurrentAnswerBackendName
            End If
        End Sub

        ' Initialize questions of the Unit Type group.
        <JitInPKCaching()>
        Private Sub InitQuestions5()
            If oWindow Is Nothing Then
                Return
            End If

            ' The question name contains parentheses and is used as a plain literal. The group
            ' lookup and the FindQuestion call below must keep identical text.
            Group10_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group10_UnitType IsNot Nothing Then
                Q11_UnitType_OperatingPanelExteriorView = Group10_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' This runs only when the local lookup failed, including when the Unit Type group
                ' itself was missing.
                If Q11_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", oGroup, Q11_UnitType_OperatingPanelExteriorView)
                End If
            End If

            ' QV11 stays Nothing unless one of the two lookups produced a question.
            If Q11_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV11_UnitType_OperatingPanelExteriorViewAnswer = Q11_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        ' Initialize questions of the Frame group.
        <JitInPKCaching()>
        Private Sub InitQuestions6()
            If oWindow Is Nothing Then
                Return
            End If

            ' In this class the Frame group supplies only Complete Door. WindowInfo_WNPC488 reads
            ' other questions from a group with the same name.
            Group13_Frame = oWindow.QuestionGroups("Frame")
            If Group13_Frame IsNot Nothing Then
                Q14_Frame_CompleteDoor = Group13_Frame.Questions("Complete Door")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' The parent is searched only when the local Frame group did not yield Complete
                ' Door.
                If Q14_Frame_CompleteDoor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Complete Door", oGroup, Q14_Frame_CompleteDoor)
                End If
            End If

            ' The answer snapshot is taken once, after both lookups have had their chance.
            If Q14_Frame_CompleteDoor IsNot Nothing Then
                QV14_Frame_CompleteDoorAnswer = Q14_Frame_CompleteDoor.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

#Region "Window Class for WNPC503"

    ''' <summary>
    ''' Caches a window's Base Color and Color / Finish questions plus its series ID.
    ''' WindowInfo_WNPC504, WindowInfo_WNPC505 and WindowInfo_WNPC506 declare the same fields and
    ''' run the same lookups, each in its own copy of the code.
    ''' </summary>
    Private Class WindowInfo_WNPC503

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Every Init method checks this field first, so it has to be set before any of them
            ' runs.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
            InitQuestions1()
            ' InitOtherFields and the question lookups touch separate fields, so the only order
            ' this constructor needs is that oWindow is assigned first.
            InitQuestions2()
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        ''' <summary>
        ''' This is copied from oWindow.SeriesID by InitOtherFields and stays 0 when the window is
        ''' Nothing.
        ''' </summary>
        Public iSeriesID As Integer

        ' Field for Q2
        Public Group1_BaseColor As QuestionGroup
        ''' <summary>
        ''' Each Q field holds a Question object and the QV field after it holds that question's
        ''' backend answer name. A QV field is set only when its Q field is not Nothing.
        ''' </summary>
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ' Field for Q6
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_Paint As Question
        Public QV5_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_ExteriorColor As Question
        Public QV6_ColorFinish_ExteriorColorAnswer As String

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' Without a window there is no series ID to read, so iSeriesID keeps its default of 0.
            If oWindow Is Nothing Then
                Return
            End If

            ' This is an Integer copy taken at construction, so later changes to the window's
            ' SeriesID are not seen here.
            iSeriesID = oWindow.SeriesID
        End Sub

        ' Initialize questions of the Base Color group.
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' The group and its first question are both named Base Color. In each lookup the group
            ' name comes first and the question name second.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            ' Only questions still Nothing after the local lookup are searched on the parent
            ' window.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                ' For example, if the Base Color group is missing here, both questions are
                ' requested from the parent under the Base Color group name.
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                End If
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If

            ' Answers are copied only after both lookup stages, so a question supplied by the
            ' parent gets its answer read as well.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ' Initialize questions of the Color / Finish group.
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' The group name includes spaces and a slash, and the parent fallback below passes the
            ' same literal.
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_Paint = Group4_ColorFinish.Questions("Paint")
                Q6_ColorFinish_ExteriorColor = Group4_ColorFinish.Questions("Exterior Color")
            End If

            ' If the Color / Finish group exists but lacks Exterior Color, only that question is
            ' searched on the parent.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oGroup, Q5_ColorFinish_Paint)
                End If
                If Q6_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oGroup, Q6_ColorFinish_ExteriorColor)
                End If
            End If

            ' Any question found on neither window leaves its QV string Nothing for later readers.
            If Q5_ColorFinish_Paint IsNot Nothing Then
                QV5_ColorFinish_PaintAnswer = Q5_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_ExteriorColor IsNot Nothing Then
                QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

#Region "Window Class for WNPC504"

    ''' <summary>
    ''' This class matches WindowInfo_WNPC503 field for field and lookup for lookup. A change to the
    ''' question names must be repeated in each class that keeps its own copy.
    ''' </summary>
    Private Class WindowInfo_WNPC504

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' All later Init methods depend on this assignment happening first.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
            InitQuestions1()
            InitQuestions2()
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Field for Q2
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ' Field for Q6
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_Paint As Question
        Public QV5_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_ExteriorColor As Question
        Public QV6_ColorFinish_ExteriorColorAnswer As String

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' With a Nothing window the method returns, and iSeriesID stays 0.
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        ' Initialize questions of the Base Color group.
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' Base Color and Exterior Aluminum Base Color are resolved together from one group
            ' lookup.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            ' The parent fallback runs only for questions this window did not provide.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                End If
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If

            ' The answer names are read once here, so they describe the answers as they stood at
            ' construction.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ' Initialize questions of the Color / Finish group.
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' Paint and Exterior Color come from the same Color / Finish group, each with its own
            ' parent fallback.
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_Paint = Group4_ColorFinish.Questions("Paint")
                Q6_ColorFinish_ExteriorColor = Group4_ColorFinish.Questions("Exterior Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oGroup, Q5_ColorFinish_Paint)
                End If
                If Q6_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oGroup, Q6_ColorFinish_ExteriorColor)
                End If
            End If

            ' Each QV string is set only when its question was found.
            If Q5_ColorFinish_Paint IsNot Nothing Then
                QV5_ColorFinish_PaintAnswer = Q5_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_ExteriorColor IsNot Nothing Then
                QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

#Region "Window Class for WNPC505"

    ''' <summary>
    ''' This class holds the same cached fields and lookup sequence as WindowInfo_WNPC503 and
    ''' WindowInfo_WNPC504.
    ''' </summary>
    Private Class WindowInfo_WNPC505

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' This must be stored before InitOtherFields and the InitQuestions calls, which all
            ' test it first.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
            InitQuestions1()
            InitQuestions2()
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Field for Q2
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ' Field for Q6
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_Paint As Question
        Public QV5_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_ExteriorColor As Question
        Public QV6_ColorFinish_ExteriorColorAnswer As String

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' The series ID is copied as an Integer snapshot.
            iSeriesID = oWindow.SeriesID
        End Sub

        ' Initialize questions of the Base Color group.
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' When the Base Color group is missing, both questions fall through to the parent
            ' search below.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            ' Nothing is searched when there is no parent window, and unresolved questions simply
            ' remain Nothing.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                End If
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If

            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ' Initialize questions of the Color / Finish group.
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' The same group and question literals are reused in the fallback calls further down.
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_Paint = Group4_ColorFinish.Questions("Paint")
                Q6_ColorFinish_ExteriorColor = Group4_ColorFinish.Questions("Exterior Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oGroup, Q5_ColorFinish_Paint)
                End If
                If Q6_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oGroup, Q6_ColorFinish_ExteriorColor)
                End If
            End If

            ' Paint and Exterior Color answers are copied independently of each other.
            If Q5_ColorFinish_Paint IsNot Nothing Then
                QV5_ColorFinish_PaintAnswer = Q5_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_ExteriorColor IsNot Nothing Then
                QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

#Region "Window Class for WNPC506"

    ''' <summary>
    ''' This class holds the same cached fields and lookups as the three classes before it.
    ''' </summary>
    Private Class WindowInfo_WNPC506

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The window is assigned first because every Init method returns early without it.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
            InitQuestions1()
            InitQuestions2()
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Field for Q2
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        Public Q3_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV3_BaseColor_ExteriorAluminumBaseColorAnswer As String
        ' Field for Q6
        Public Group4_ColorFinish As QuestionGroup
        Public Q5_ColorFinish_Paint As Question
        Public QV5_ColorFinish_PaintAnswer As String
        Public Q6_ColorFinish_ExteriorColor As Question
        Public QV6_ColorFinish_ExteriorColorAnswer As String

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' This is an Integer copy of the window's series ID, left at 0 if the window is
            ' Nothing.
            iSeriesID = oWindow.SeriesID
        End Sub

        ' Initialize questions of the Base Color group.
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' This resolves the Base Color group once, and both of its questions are read from
            ' that group.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
                Q3_BaseColor_ExteriorAluminumBaseColor = Group1_BaseColor.Questions("Exterior Aluminum Base Color")
            End If

            ' The fallback is limited to questions still Nothing after the local group lookup.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                End If
                If Q3_BaseColor_ExteriorAluminumBaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", oGroup, Q3_BaseColor_ExteriorAluminumBaseColor)
                End If
            End If

            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Q3_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                QV3_BaseColor_ExteriorAluminumBaseColorAnswer = Q3_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ' Initialize questions of the Color / Finish group.
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' The Color / Finish group must be named exactly as in the parent fallback calls
            ' below.
            Group4_ColorFinish = oWindow.QuestionGroups("Color / Finish")
            If Group4_ColorFinish IsNot Nothing Then
                Q5_ColorFinish_Paint = Group4_ColorFinish.Questions("Paint")
                Q6_ColorFinish_ExteriorColor = Group4_ColorFinish.Questions("Exterior Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q5_ColorFinish_Paint Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", oGroup, Q5_ColorFinish_Paint)
                End If
                If Q6_ColorFinish_ExteriorColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", oGroup, Q6_ColorFinish_ExteriorColor)
                End If
            End If

            ' A question missing from both windows leaves its QV field Nothing.
            If Q5_ColorFinish_Paint IsNot Nothing Then
                QV5_ColorFinish_PaintAnswer = Q5_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Q6_ColorFinish_ExteriorColor IsNot Nothing Then
                QV6_ColorFinish_ExteriorColorAnswer = Q6_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

#Region "Window Class for WNPC488"

    ''' <summary>
    ''' Caches a window's series ID, its Base Color question and three Frame questions. Unlike
    ''' WindowInfo_WNPC503, it does not read Exterior Aluminum Base Color.
    ''' </summary>
    Private Class WindowInfo_WNPC488

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' oWindow is set first so that the Init methods do not take their early return.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
            InitQuestions1()
            InitQuestions2()
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Field for Q2
        Public Group1_BaseColor As QuestionGroup
        ''' <summary>
        ''' The QV field receives the backend answer name only when Q2 is resolved.
        ''' </summary>
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String
        ' Field for Q6
        Public Group3_Frame As QuestionGroup
        ''' <summary>
        ''' These are the three Frame questions, each paired with a QV string that holds its answer
        ''' name taken at construction.
        ''' </summary>
        Public Q4_Frame_BaseJambDepth As Question
        Public QV4_Frame_BaseJambDepthAnswer As String
        Public Q5_Frame_SillType As Question
        Public QV5_Frame_SillTypeAnswer As String
        Public Q6_Frame_JambWidth As Question
        Public QV6_Frame_JambWidthAnswer As String

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' The series ID is copied once and stays 0 if there was no window.
            iSeriesID = oWindow.SeriesID
        End Sub

        ' Initialize questions of the Base Color group.
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' Only the Base Color question is taken from this group in this class.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                End If
            End If

            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub

        ' Initialize questions of the Frame group.
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' This Frame group lookup is separate from the one in WindowInfo_WNPC499 and asks for
            ' different questions.
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Group3_Frame IsNot Nothing Then
                Q4_Frame_BaseJambDepth = Group3_Frame.Questions("Base Jamb Depth")
                Q5_Frame_SillType = Group3_Frame.Questions("Sill Type")
                Q6_Frame_JambWidth = Group3_Frame.Questions("Jamb Width")
            End If

            ' Each of the three Frame questions falls back to the parent on its own. For example,
            ' if Sill Type alone is missing locally, only that FindQuestion call runs.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q4_Frame_BaseJambDepth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Base Jamb Depth", oGroup, Q4_Frame_BaseJambDepth)
                End If
                If Q5_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", oGroup, Q5_Frame_SillType)
                End If
                If Q6_Frame_JambWidth Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oGroup, Q6_Frame_JambWidth)
                End If
            End If

            ' Answers are copied per question, so a missing Base Jamb Depth does not prevent Sill
            ' Type or Jamb Width from being read.
            If Q4_Frame_BaseJambDepth IsNot Nothing Then
                QV4_Frame_BaseJambDepthAnswer = Q4_Frame_BaseJambDepth.CurrentAnswerBackendName
            End If
            If Q5_Frame_SillType IsNot Nothing Then
                QV5_Frame_SillTypeAnswer = Q5_Frame_SillType.CurrentAnswerBackendName
            End If
            If Q6_Frame_JambWidth IsNot Nothing Then
                QV6_Frame_JambWidthAnswer = Q6_Frame_JambWidth.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

#Region "Window Class for WNPC489"

    ''' <summary>
    ''' Holds only the window and its series ID, and its constructor runs no question lookup.
    ''' </summary>
    Private Class WindowInfo_WNPC489

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' This is stored before InitOtherFields, which returns early when the window is
            ' Nothing.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' This is the only value this class derives from the window.
            iSeriesID = oWindow.SeriesID
        End Sub

    End Class

#End Region

#Region "Window Class for WNPC490"

    ''' <summary>
    ''' Like WindowInfo_WNPC489, this class keeps just the window and its series ID.
    ''' </summary>
    Private Class WindowInfo_WNPC490

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Only InitOtherFields follows, so the series ID is the sole derived value.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' This is an Integer snapshot, 0 when no window was given.
            iSeriesID = oWindow.SeriesID
        End Sub

    End Class

#End Region

#Region "Window Class for WNPC491"

    ''' <summary>
    ''' This class has the same shape as WindowInfo_WNPC489 and WindowInfo_WNPC490: the window and
    ''' its series ID, with no questions.
    ''' </summary>
    Private Class WindowInfo_WNPC491

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' InitOtherFields needs this assignment before it can read SeriesID.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' The series ID is copied once at construction.
            iSeriesID = oWindow.SeriesID
        End Sub

    End Class

#End Region

#Region "Window Class for WNPC492"

    ''' <summary>
    ''' Resolves only the Hardware Footlock question. It has no series ID field and no
    ''' InitOtherFields, so the constructor goes straight to the question lookup.
    ''' </summary>
    Private Class WindowInfo_WNPC492

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' This is stored before InitQuestions1, which returns at once if it is Nothing.
            Me.oWindow = oWindow

            ' Initialize other fields.

            ' Initialize any questions.
            InitQuestions1()
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow

        ' Field for Q2
        Public Group1_Hardware As QuestionGroup
        ''' <summary>
        ''' The Q field holds the Footlock question, and the QV field holds its backend answer name,
        ''' which stays Nothing if the question is not found.
        ''' </summary>
        Public Q2_Hardware_Footlock As Question
        Public QV2_Hardware_FootlockAnswer As String

        ' Initialize questions of the Hardware group.
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' The Hardware group is found by name, and the Footlock literal is repeated in the
            ' parent fallback below.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
            End If

            ' Without a parent window, a Footlock question missing from this window stays
            ' unresolved.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_Hardware_Footlock Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", oGroup, Q2_Hardware_Footlock)
                End If
            End If

            ' The answer name is taken once, after both lookup stages.
            If Q2_Hardware_Footlock IsNot Nothing Then
                QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

#Region "Window Class for WNPC482"

    ''' <summary>
    ''' Caches a window's series ID and its single Base Color question.
    ''' </summary>
    Private Class WindowInfo_WNPC482

        ' Constructor for this window's class.
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be set first, since both Init methods return early without it.
            Me.oWindow = oWindow

            ' Initialize other fields.
            InitOtherFields()

            ' Initialize any questions.
            InitQuestions1()
        End Sub

        ' Fields for this window's class.
        Public oWindow As AWindow
        ''' <summary>
        ''' This is filled by InitOtherFields from the window's SeriesID and stays 0 when no window
        ''' is given.
        ''' </summary>
        Public iSeriesID As Integer

        ' Field for Q2
        Public Group1_BaseColor As QuestionGroup
        Public Q2_BaseColor_BaseColor As Question
        Public QV2_BaseColor_BaseColorAnswer As String

        ' Initialize other fields.
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            iSeriesID = oWindow.SeriesID
        End Sub

        ' Initialize questions of the Base Color group.
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' The group and the question share the name Base Color, and the group name comes first
            ' in the fallback call.
            Group1_BaseColor = oWindow.QuestionGroups("Base Color")
            If Group1_BaseColor IsNot Nothing Then
                Q2_BaseColor_BaseColor = Group1_BaseColor.Questions("Base Color")
            End If

            ' The parent is searched only if this window's own group did not supply the question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oGroup As QuestionGroup = Nothing
                If Q2_BaseColor_BaseColor Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", oGroup, Q2_BaseColor_BaseColor)
                End If
            End If

            ' QV2 remains Nothing when neither window holds a Base Color question.
            If Q2_BaseColor_BaseColor IsNot Nothing Then
                QV2_BaseColor_BaseColorAnswer = Q2_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
        End Sub
    End Class

#End Region

End Class
