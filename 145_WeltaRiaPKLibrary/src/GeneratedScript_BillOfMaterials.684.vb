' Defines private per-window snapshot classes nested in the bill-of-materials script. Each class
' wraps one AWindow and records, at construction, a fixed set of configurator questions and their
' current backend answer names. Every constructor stores the window, and all but
' WindowInfo_WNAIV687 then run a fixed sequence of Init methods. Each Init method returns early
' when the window is Nothing, so a snapshot built from Nothing keeps every field at its default. A
' question is looked up first in the window's own named group, then through FindQuestion on the
' parent window if it is still missing, and only then is its answer copied into a matching string
' field. Some classes also copy the series ID, product type or base product type, or hold a
' Boolean pair whose NotSet flag starts True.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.GeneratedScriptDrivers_BillOfMaterials
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports WeltaRia.PKLibrary.DataAccess.ObjectModel
Imports WeltaRia.PKLibrary.Utilities
Imports ZALDETIA.Services.Utilities


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Snapshot holding the series ID, the base product type text and twelve questions in four
    ''' groups: eight under Color / Finish, one under Unit Type, one under Frame and two under Base
    ''' Color. Each group is handled by its own Init method.
    ''' </summary>
    Private Class WindowInfo_WNAIV262
        ''' <summary>
        ''' The window read by every Init method. When it is Nothing, every other field keeps its
        ''' default: 0 for the series ID and Nothing for strings and references.
        ''' </summary>
        Public oWindow As AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' Text produced by ToString on the window's BaseProductType, captured once in
        ''' InitOtherFields.
        ''' </summary>
        Public sBasePType As String

        ''' <summary>
        ''' Fields come in pairs: a Question reference Qn and a string QVn that holds that
        ''' question's backend answer name. Nothing in this class uses the numbers as indices; they
        ''' only order the fields.
        ''' </summary>
        Public Group1_ColorFinish As QuestionGroup
        Public Q2_ColorFinish_FrameOptionsColor As Question
        ''' <summary>
        ''' Stays Nothing when Q2 could not be located in the window's group or through the parent
        ''' window. It is also Nothing if the located question's answer name is Nothing, so this
        ''' field alone cannot tell those cases apart.
        ''' </summary>
        Public QV2_ColorFinish_FrameOptionsColorAnswer As String
        Public Q5_ColorFinish_ExteriorPaintColor As Question
        Public QV5_ColorFinish_ExteriorPaintColorAnswer As String
        Public Q6_ColorFinish_BrickmouldPaintColors As Question
        Public QV6_ColorFinish_BrickmouldPaintColorsAnswer As String
        Public Q7_ColorFinish_InteriorPaintColor As Question
        Public QV7_ColorFinish_InteriorPaintColorAnswer As String
        Public Q8_ColorFinish_ExteriorColor As Question
        Public QV8_ColorFinish_ExteriorColorAnswer As String
        Public Q9_ColorFinish_InteriorColor As Question
        Public QV9_ColorFinish_InteriorColorAnswer As String
        Public Q10_ColorFinish_Paint As Question
        Public QV10_ColorFinish_PaintAnswer As String
        Public Q11_ColorFinish_PaintColor As Question
        Public QV11_ColorFinish_PaintColorAnswer As String
        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_SwingOrientation As Question
        Public QV4_UnitType_SwingOrientationAnswer As String
        Public Group12_Frame As QuestionGroup
        Public Q13_Frame_BrickmouldorNailFin As Question
        Public QV13_Frame_BrickmouldorNailFinAnswer As String
        Public Group14_BaseColor As QuestionGroup
        Public Q15_BaseColor_BaseColor As Question
        Public QV15_BaseColor_BaseColorAnswer As String
        Public Q16_BaseColor_ExteriorAluminumBaseColor As Question
        Public QV16_BaseColor_ExteriorAluminumBaseColorAnswer As String

        ''' <summary>
        ''' oWindow must be assigned before any Init call, because each Init method reads it. The
        ''' Init methods write disjoint fields, so swapping their order would not change the
        ''' resulting snapshot.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
            InitQuestions3()
            InitQuestions4()
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            ' This guard is repeated in every Init method. A Nothing window leaves iSeriesID at 0
            ' and sBasePType at Nothing instead of failing on the property reads below.
            If oWindow Is Nothing Then
                Return
            End If

            ' Series ID and product text are read once here. Later changes on the window are not
            ' reflected, because nothing in this class assigns these fields again.
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' First source is the window's own group, looked up by display name. If the group is
            ' absent, the Nothing check below skips all eight local lookups, and every Color /
            ' Finish question depends on the parent fallback.
            Me.Group1_ColorFinish = oWindow.QuestionGroups.Item("Color / Finish")
            If Group1_ColorFinish IsNot Nothing Then
                Me.Q2_ColorFinish_FrameOptionsColor = Me.Group1_ColorFinish.Questions.Item("Frame Options Color")
                Me.Q5_ColorFinish_ExteriorPaintColor = Me.Group1_ColorFinish.Questions.Item("Exterior Paint Color")
                Me.Q6_ColorFinish_BrickmouldPaintColors = Me.Group1_ColorFinish.Questions.Item("Brickmould Paint Colors")
                Me.Q7_ColorFinish_InteriorPaintColor = Me.Group1_ColorFinish.Questions.Item("Interior Paint Color")
                Me.Q8_ColorFinish_ExteriorColor = Me.Group1_ColorFinish.Questions.Item("Exterior Color")
                Me.Q9_ColorFinish_InteriorColor = Me.Group1_ColorFinish.Questions.Item("Interior Color")
                Me.Q10_ColorFinish_Paint = Me.Group1_ColorFinish.Questions.Item("Paint")
                Me.Q11_ColorFinish_PaintColor = Me.Group1_ColorFinish.Questions.Item("Paint Color")
            End If
            ' Fallback for windows that have a parent. Each question not already found is
            ' requested from the parent by group name and question name. A question found locally
            ' is never replaced, so the window's own question takes precedence over the parent's.
            If oWindow.ParentWindow IsNot Nothing Then
                ' One c_Group variable is passed to every FindQuestion call in this block, and its
                ' contents are never read afterwards. Only the question field passed as the last
                ' argument is checked later.
                Dim c_Group As QuestionGroup = Nothing
                ' Example: the window has Color / Finish with Exterior Color but without Frame
                ' Options Color. Q8 keeps the local question, while the parent is asked only for
                ' Frame Options Color and the other missing ones.
                If Me.Q2_ColorFinish_FrameOptionsColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Frame Options Color", c_Group, Me.Q2_ColorFinish_FrameOptionsColor)
                If Me.Q5_ColorFinish_ExteriorPaintColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Paint Color", c_Group, Me.Q5_ColorFinish_ExteriorPaintColor)
                If Me.Q6_ColorFinish_BrickmouldPaintColors Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Brickmould Paint Colors", c_Group, Me.Q6_ColorFinish_BrickmouldPaintColors)
                If Me.Q7_ColorFinish_InteriorPaintColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Paint Color", c_Group, Me.Q7_ColorFinish_InteriorPaintColor)
                If Me.Q8_ColorFinish_ExteriorColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Exterior Color", c_Group, Me.Q8_ColorFinish_ExteriorColor)
                If Me.Q9_ColorFinish_InteriorColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Interior Color", c_Group, Me.Q9_ColorFinish_InteriorColor)
                If Me.Q10_ColorFinish_Paint Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint", c_Group, Me.Q10_ColorFinish_Paint)
                If Me.Q11_ColorFinish_PaintColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Color / Finish", "Paint Color", c_Group, Me.Q11_ColorFinish_PaintColor)
            End If

            ' Answers are copied only after both lookup steps have run, so a question obtained
            ' from the parent yields its answer exactly as a local one does. A question still
            ' Nothing leaves its answer string Nothing.
            If Me.Q2_ColorFinish_FrameOptionsColor IsNot Nothing Then
                ' Copied as a plain string at construction. Nothing in this class refreshes it if
                ' the question's current answer changes afterwards.
                Me.QV2_ColorFinish_FrameOptionsColorAnswer = Me.Q2_ColorFinish_FrameOptionsColor.CurrentAnswerBackendName
            End If
            If Me.Q5_ColorFinish_ExteriorPaintColor IsNot Nothing Then
                Me.QV5_ColorFinish_ExteriorPaintColorAnswer = Me.Q5_ColorFinish_ExteriorPaintColor.CurrentAnswerBackendName
            End If
            If Me.Q6_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
                Me.QV6_ColorFinish_BrickmouldPaintColorsAnswer = Me.Q6_ColorFinish_BrickmouldPaintColors.CurrentAnswerBackendName
            End If
            If Me.Q7_ColorFinish_InteriorPaintColor IsNot Nothing Then
                Me.QV7_ColorFinish_InteriorPaintColorAnswer = Me.Q7_ColorFinish_InteriorPaintColor.CurrentAnswerBackendName
            End If
            If Me.Q8_ColorFinish_ExteriorColor IsNot Nothing Then
                Me.QV8_ColorFinish_ExteriorColorAnswer = Me.Q8_ColorFinish_ExteriorColor.CurrentAnswerBackendName
            End If
            If Me.Q9_ColorFinish_InteriorColor IsNot Nothing Then
                Me.QV9_ColorFinish_InteriorColorAnswer = Me.Q9_ColorFinish_InteriorColor.CurrentAnswerBackendName
            End If
            If Me.Q10_ColorFinish_Paint IsNot Nothing Then
                Me.QV10_ColorFinish_PaintAnswer = Me.Q10_ColorFinish_Paint.CurrentAnswerBackendName
            End If
            If Me.Q11_ColorFinish_PaintColor IsNot Nothing Then
                Me.QV11_ColorFinish_PaintColorAnswer = Me.Q11_ColorFinish_PaintColor.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Same three steps as InitQuestions1 (local group, parent fallback, answer copy), limited
        ''' to Swing Orientation in the Unit Type group.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Me.Group3_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Me.Q4_UnitType_SwingOrientation = Me.Group3_UnitType.Questions.Item("Swing Orientation")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' Runs only when the Unit Type group was absent locally or did not yield Swing
                ' Orientation, and only when a parent window exists.
                If Me.Q4_UnitType_SwingOrientation Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", c_Group, Me.Q4_UnitType_SwingOrientation)
            End If

            If Me.Q4_UnitType_SwingOrientation IsNot Nothing Then
                Me.QV4_UnitType_SwingOrientationAnswer = Me.Q4_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Same pattern for the single Brickmould or Nail Fin question of the Frame group.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions3()
            If oWindow Is Nothing Then
                Return
            End If

            Me.Group12_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group12_Frame IsNot Nothing Then
                Me.Q13_Frame_BrickmouldorNailFin = Me.Group12_Frame.Questions.Item("Brickmould or Nail Fin")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' Without a parent window and without a local Frame group, Q13 and its answer both
                ' stay Nothing.
                If Me.Q13_Frame_BrickmouldorNailFin Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", c_Group, Me.Q13_Frame_BrickmouldorNailFin)
            End If

            If Me.Q13_Frame_BrickmouldorNailFin IsNot Nothing Then
                Me.QV13_Frame_BrickmouldorNailFinAnswer = Me.Q13_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Same pattern for the two questions of the Base Color group.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions4()
            If oWindow Is Nothing Then
                Return
            End If

            ' The group and one of its questions share the name Base Color. This call resolves the
            ' group; the Item call on Questions below resolves the question inside it.
            Me.Group14_BaseColor = oWindow.QuestionGroups.Item("Base Color")
            If Group14_BaseColor IsNot Nothing Then
                Me.Q15_BaseColor_BaseColor = Me.Group14_BaseColor.Questions.Item("Base Color")
                Me.Q16_BaseColor_ExteriorAluminumBaseColor = Me.Group14_BaseColor.Questions.Item("Exterior Aluminum Base Color")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' The two parent lookups are independent. If Q15 was found locally but Q16 was
                ' not, only the second call runs, and both calls reuse the same c_Group.
                If Me.Q15_BaseColor_BaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Base Color", c_Group, Me.Q15_BaseColor_BaseColor)
                If Me.Q16_BaseColor_ExteriorAluminumBaseColor Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Base Color", "Exterior Aluminum Base Color", c_Group, Me.Q16_BaseColor_ExteriorAluminumBaseColor)
            End If

            ' Each answer is guarded separately, so one missing question does not prevent copying
            ' the other's answer.
            If Me.Q15_BaseColor_BaseColor IsNot Nothing Then
                Me.QV15_BaseColor_BaseColorAnswer = Me.Q15_BaseColor_BaseColor.CurrentAnswerBackendName
            End If
            If Me.Q16_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                Me.QV16_BaseColor_ExteriorAluminumBaseColorAnswer = Me.Q16_BaseColor_ExteriorAluminumBaseColor.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Snapshot holding the base product type text and the two sill questions of the Frame group.
    ''' Unlike WindowInfo_WNAIV262, it keeps no series ID.
    ''' </summary>
    Private Class WindowInfo_WNAIV479
        Public oWindow As AWindow
        Public sBasePType As String

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillExtendedtositbrickmould As Question
        Public QV2_Frame_SillExtendedtositbrickmouldAnswer As String
        Public Q3_Frame_SillType As Question
        Public QV3_Frame_SillTypeAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitOtherFields()
            InitQuestions1()
        End Sub

        ''' <summary>
        ''' Only sBasePType is captured here. A Nothing window leaves it Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            Me.sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' Both sill questions come from the same Frame group. If the group is missing locally,
            ' both fall through to the parent lookup.
            Me.Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                ' The key must match the question's name as stored in the group, including the
                ' lower-case words and missing punctuation in this text.
                Me.Q2_Frame_SillExtendedtositbrickmould = Me.Group1_Frame.Questions.Item("Sill Extended to sit brickmould")
                Me.Q3_Frame_SillType = Me.Group1_Frame.Questions.Item("Sill Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' The question name passed to the parent is the same text used for the local
                ' lookup, so both sources are searched for the same question.
                If Me.Q2_Frame_SillExtendedtositbrickmould Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Extended to sit brickmould", c_Group, Me.Q2_Frame_SillExtendedtositbrickmould)
                If Me.Q3_Frame_SillType Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", c_Group, Me.Q3_Frame_SillType)
            End If

            ' Each answer is copied only when its question was located by either route.
            If Me.Q2_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                Me.QV2_Frame_SillExtendedtositbrickmouldAnswer = Me.Q2_Frame_SillExtendedtositbrickmould.CurrentAnswerBackendName
            End If
            If Me.Q3_Frame_SillType IsNot Nothing Then
                Me.QV3_Frame_SillTypeAnswer = Me.Q3_Frame_SillType.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Minimal snapshot with only the window and the Brickmould or Nail Fin answer from Frame. It
    ''' has no InitOtherFields because it keeps no window-level values.
    ''' </summary>
    Private Class WindowInfo_WNAIV476
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitQuestions1()
        End Sub

        ''' <summary>
        ''' A Nothing window leaves the group, the question and the answer all Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Me.Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_BrickmouldorNailFin = Me.Group1_Frame.Questions.Item("Brickmould or Nail Fin")
            End If
            ' The parent is consulted only when the local Frame group did not supply the question.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                If Me.Q2_Frame_BrickmouldorNailFin Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", c_Group, Me.Q2_Frame_BrickmouldorNailFin)
            End If

            If Me.Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                Me.QV2_Frame_BrickmouldorNailFinAnswer = Me.Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Holds only the window and one Boolean pair. The constructor runs no lookups, so it reads
    ''' nothing from the window and accepts Nothing without any guard being needed.
    ''' </summary>
    Private Class WindowInfo_WNAIV687
        Public oWindow As AWindow

        ''' <summary>
        ''' Starts True, while CF_IsToplitePresent starts False. Nothing in this class changes
        ''' either field, so any other value for the pair must be assigned through these public
        ''' fields.
        ''' </summary>
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class


    ''' <summary>
    ''' Snapshot with only the Brickmould Size answer from the Frame group, found by the same
    ''' local-then-parent lookup as the other classes.
    ''' </summary>
    Private Class WindowInfo_WNAIV1000
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldSize As Question
        Public QV2_Frame_BrickmouldSizeAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitQuestions1()
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Me.Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_BrickmouldSize = Me.Group1_Frame.Questions.Item("Brickmould Size")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' Runs only when Q2 is still Nothing after the local lookup, and only for a window
                ' that has a parent.
                If Me.Q2_Frame_BrickmouldSize Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould Size", c_Group, Me.Q2_Frame_BrickmouldSize)
            End If

            If Me.Q2_Frame_BrickmouldSize IsNot Nothing Then
                Me.QV2_Frame_BrickmouldSizeAnswer = Me.Q2_Frame_BrickmouldSize.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Same fields and lookup as WindowInfo_WNAIV476, but declared as a separate type, so an
    ''' instance of one cannot be used where the other is expected.
    ''' </summary>
    Private Class WindowInfo_WNAIV475
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitQuestions1()
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Me.Group1_Frame = oWindow.QuestionGroups.Item("Frame")
            If Group1_Frame IsNot Nothing Then
                Me.Q2_Frame_BrickmouldorNailFin = Me.Group1_Frame.Questions.Item("Brickmould or Nail Fin")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' The lookup uses the same group and question names as in WindowInfo_WNAIV262's
                ' InitQuestions3, so both classes capture the same answer from a given window.
                If Me.Q2_Frame_BrickmouldorNailFin Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", c_Group, Me.Q2_Frame_BrickmouldorNailFin)
            End If

            If Me.Q2_Frame_BrickmouldorNailFin IsNot Nothing Then
                Me.QV2_Frame_BrickmouldorNailFinAnswer = Me.Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Snapshot of the product type and the caming answers from the Door Panel and Sidelite Panel
    ''' groups. Each group has its own Init method, so a window with only one of the groups still
    ''' gets that group's answer.
    ''' </summary>
    Private Class WindowInfo_WNAIV302
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts at 0 and keeps that value when the window is Nothing, because InitOtherFields
        ''' returns before assigning it.
        ''' </summary>
        Public iPType As ProductTypes = 0

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_CamingOptions As Question
        Public QV2_DoorPanel_CamingOptionsAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteCamingOptions As Question
        Public QV4_SidelitePanel_SideliteCamingOptionsAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' The product type is read directly rather than as text, unlike sBasePType in the
            ' classes above.
            Me.iPType = Me.oWindow.ProductType
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' If the window has no Door Panel group, Q2 can still come from the parent's Door
            ' Panel group below.
            Me.Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Me.Q2_DoorPanel_CamingOptions = Me.Group1_DoorPanel.Questions.Item("Caming Options")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_CamingOptions Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Caming Options", c_Group, Me.Q2_DoorPanel_CamingOptions)
            End If

            If Me.Q2_DoorPanel_CamingOptions IsNot Nothing Then
                Me.QV2_DoorPanel_CamingOptionsAnswer = Me.Q2_DoorPanel_CamingOptions.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            ' This group lookup is independent of the Door Panel one, so a missing Door Panel
            ' group does not affect the sidelite answer.
            Me.Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Me.Q4_SidelitePanel_SideliteCamingOptions = Me.Group3_SidelitePanel.Questions.Item("Sidelite Caming Options")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' The sidelite question has its own name with a Sidelite prefix, so it can never
                ' be satisfied by the door panel's Caming Options question.
                If Me.Q4_SidelitePanel_SideliteCamingOptions Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Caming Options", c_Group, Me.Q4_SidelitePanel_SideliteCamingOptions)
            End If

            If Me.Q4_SidelitePanel_SideliteCamingOptions IsNot Nothing Then
                Me.QV4_SidelitePanel_SideliteCamingOptionsAnswer = Me.Q4_SidelitePanel_SideliteCamingOptions.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Snapshot of the series ID and the Unit Type answer, plus a Boolean pair for GetCanGoOnRobot
    ''' whose NotSet flag starts True.
    ''' </summary>
    Private Class WindowInfo_WNAIV827
        Public oWindow As AWindow
        Public iSeriesID As Integer

        ''' <summary>
        ''' Starts True, while CF_GetCanGoOnRobot starts False. Neither is changed inside this
        ''' class.
        ''' </summary>
        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        Public CF_GetCanGoOnRobot As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitOtherFields()
            InitQuestions1()
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' Only the series ID is copied. A Nothing window leaves it at 0.
            Me.iSeriesID = Me.oWindow.SeriesID
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' The group and its question are both named Unit Type, so the same text is used twice,
            ' here and in the parent lookup below.
            Me.Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Me.Q2_UnitType_UnitType = Me.Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                If Me.Q2_UnitType_UnitType Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", c_Group, Me.Q2_UnitType_UnitType)
            End If

            ' A question located by either route has its backend answer name copied once, at
            ' construction.
            If Me.Q2_UnitType_UnitType IsNot Nothing Then
                Me.QV2_UnitType_UnitTypeAnswer = Me.Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Like WindowInfo_WNAIV827 but without a series ID and with a second Boolean pair for
    ''' GetCanGoOnUPAL. Its constructor therefore has no InitOtherFields step.
    ''' </summary>
    Private Class WindowInfo_WNAIV1130
        Public oWindow As AWindow

        Public CFNotSet_GetCanGoOnRobot As Boolean = True
        Public CF_GetCanGoOnRobot As Boolean

        ''' <summary>
        ''' Starts True, while CF_GetCanGoOnUPAL starts False. Nothing in this class assigns either
        ''' field, independently of the GetCanGoOnRobot pair.
        ''' </summary>
        Public CFNotSet_GetCanGoOnUPAL As Boolean = True
        Public CF_GetCanGoOnUPAL As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitQuestions1()
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Me.Group1_UnitType = oWindow.QuestionGroups.Item("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Me.Q2_UnitType_UnitType = Me.Group1_UnitType.Questions.Item("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' Same parent fallback as in WindowInfo_WNAIV827, with the group name and question
                ' name both Unit Type.
                If Me.Q2_UnitType_UnitType Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", c_Group, Me.Q2_UnitType_UnitType)
            End If

            If Me.Q2_UnitType_UnitType IsNot Nothing Then
                Me.QV2_UnitType_UnitTypeAnswer = Me.Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Snapshot of the Caulk Mouldings answer from the Quality Control Options group.
    ''' </summary>
    Private Class WindowInfo_WNAIV1048
        Public oWindow As AWindow

        Public Group1_QualityControlOptions As QuestionGroup
        Public Q2_QualityControlOptions_CaulkMouldings As Question
        Public QV2_QualityControlOptions_CaulkMouldingsAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitQuestions1()
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            Me.Group1_QualityControlOptions = oWindow.QuestionGroups.Item("Quality Control Options")
            If Group1_QualityControlOptions IsNot Nothing Then
                Me.Q2_QualityControlOptions_CaulkMouldings = Me.Group1_QualityControlOptions.Questions.Item("Caulk Mouldings")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' The parent is asked only when the local group is absent or lacks Caulk
                ' Mouldings.
                If Me.Q2_QualityControlOptions_CaulkMouldings Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Quality Control Options", "Caulk Mouldings", c_Group, Me.Q2_QualityControlOptions_CaulkMouldings)
            End If

            If Me.Q2_QualityControlOptions_CaulkMouldings IsNot Nothing Then
                Me.QV2_QualityControlOptions_CaulkMouldingsAnswer = Me.Q2_QualityControlOptions_CaulkMouldings.CurrentAnswerBackendName
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Snapshot of the product type and the custom glass cut-out location answers for the door
    ''' panel and the sidelite panel. Each answer is gathered by its own Init method.
    ''' </summary>
    Private Class WindowInfo_WNAIV655
        Public oWindow As AWindow
        Public iPType As ProductTypes = 0

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_CustomGlassCutOutLocation As Question
        Public QV2_DoorPanel_CustomGlassCutOutLocationAnswer As String
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteCustomGlassCutOutLocation As Question
        Public QV4_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer As String

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            ' Call into separate functions to initialize each field group.  This works around the 64KB IL
            '  size limitation imposed by the runtime.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then
                Return
            End If

            ' Stays 0 for a Nothing window, as set in the field declaration.
            Me.iPType = Me.oWindow.ProductType
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then
                Return
            End If

            ' If this group is missing, the door answer depends on the parent fallback, while the
            ' sidelite answer in InitQuestions2 is unaffected.
            Me.Group1_DoorPanel = oWindow.QuestionGroups.Item("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Me.Q2_DoorPanel_CustomGlassCutOutLocation = Me.Group1_DoorPanel.Questions.Item("Custom Glass Cut-Out Location")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_CustomGlassCutOutLocation Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Custom Glass Cut-Out Location", c_Group, Me.Q2_DoorPanel_CustomGlassCutOutLocation)
            End If

            If Me.Q2_DoorPanel_CustomGlassCutOutLocation IsNot Nothing Then
                Me.QV2_DoorPanel_CustomGlassCutOutLocationAnswer = Me.Q2_DoorPanel_CustomGlassCutOutLocation.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then
                Return
            End If

            Me.Group3_SidelitePanel = oWindow.QuestionGroups.Item("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                ' The sidelite question name differs from the door's by its Sidelite prefix, so
                ' the two answers are always looked up and stored separately.
                Me.Q4_SidelitePanel_SideliteCustomGlassCutOutLocation = Me.Group3_SidelitePanel.Questions.Item("Sidelite Custom Glass Cut-Out Location")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim c_Group As QuestionGroup = Nothing
                ' As elsewhere, a question found in the window's own group is never overridden by
                ' the parent's question of the same name.
                If Me.Q4_SidelitePanel_SideliteCustomGlassCutOutLocation Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Custom Glass Cut-Out Location", c_Group, Me.Q4_SidelitePanel_SideliteCustomGlassCutOutLocation)
            End If

            ' If neither source has the question, this answer stays Nothing, while the door answer
            ' from InitQuestions1 may still be set.
            If Me.Q4_SidelitePanel_SideliteCustomGlassCutOutLocation IsNot Nothing Then
                Me.QV4_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer = Me.Q4_SidelitePanel_SideliteCustomGlassCutOutLocation.CurrentAnswerBackendName
            End If
        End Sub


    End Class


End Class
