' Nested helper classes of GeneratedScript_BillOfMaterials, each built around one AWindow, that
' take a snapshot of that window's settings. The constructor stores the window, may copy plain
' window properties, and then resolves specific configuration questions. For each question it
' keeps both the Question object and its current backend answer name in public fields. A question
' is first looked up by group and question name on the window itself, and the parent window's
' FindQuestion is used only when the window has a parent and the local lookup left the question
' Nothing. Every init method exits at once on a Nothing window, so oWindow must be assigned before
' they run. The paired CFNotSet_/CF_ Boolean fields start as True/False and are not assigned by
' any method shown here.
Imports System.Math
Imports ZALDETIA.Protocol

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    Partial Private Class WindowInfo_WNPE242


        'Infrequently used customformulas
        Public CFNotSet_ICAP513 As Boolean = True


        ''' <summary>
        ''' Like the other CFNotSet_ flags, this one starts True, and this constructor leaves it
        ''' untouched, so it stays True until code outside these methods assigns it.
        ''' </summary>
        Public CFNotSet_ICAP431 As Boolean = True


        Public CFNotSet_ICAP263 As Boolean = True


        ''' <summary>
        ''' Stores the window before anything else, because InitOtherFields and InitQuestions1 both
        ''' read oWindow and return early when it is Nothing. This class calls only the first
        ''' question init, with no second pass.
        ''' </summary>
        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()

            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one window holding the Frame group's transom material question and the Unit Type
    ''' group's mastergrain frame question, with three custom-formula flag pairs; all question
    ''' fields are filled once, in the constructor.
    ''' </summary>
    Private Class WindowInfo_WNPE243
        ''' <summary>
        ''' Source for every init method below; when it is Nothing, each of them returns immediately
        ''' and every other field keeps its declared default.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Copied from the window's ProductType by InitOtherFields; it keeps its declared default
        ''' if the window is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing


        'Infrequently used customformulas
        Public CFNotSet_ICAP263 As Boolean = True


        ''' <summary>
        ''' Paired with CFNotSet_ICAP263: the flag starts True and this value starts False, and no
        ''' method in this class assigns either one.
        ''' </summary>
        Public CF_ICAP263 As Boolean

        Public CFNotSet_ICAP431 As Boolean = True


        Public CF_ICAP431 As Boolean

        Public CFNotSet_AcI45C1 As Boolean = True


        Public CF_AcI45C1 As Boolean

        ''' <summary>
        ''' Group looked up by name on this window; it can remain Nothing when the window has no
        ''' such group, in which case the question may still come from the parent window.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        ''' <summary>
        ''' Plain String copy of the question's answer taken at construction; it does not follow
        ''' later changes to the question's answer.
        ''' </summary>
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_MastergrainFrame As Question
        Public QV4_UnitType_MastergrainFrameAnswer As String


        ''' <summary>
        ''' Runs before the question lookups in the constructor and reads only the product type, so
        ''' it has no dependency on the question fields.
        ''' </summary>
        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iPType = Me.oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Resolves the transom frame material question in three steps: the local group by name,
        ''' then the parent window as a fallback, then a one-time copy of the current answer.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            ' The group may be absent on this window, so the result is checked for Nothing before
            ' the question is requested from it.
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Me.Q2_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions("Transom Frame Material")
            End If

            ' The parent is consulted only when this window has one and the question is still
            ' Nothing. For example, a window whose Frame group lacks the question, or that has no
            ' Frame group at all, goes to its parent; a window without a parent just keeps
            ' Nothing.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                ' Receives the group argument for FindQuestion. It is local and discarded
                ' afterwards; only the question field is kept.
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_Frame_TransomFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", _
                    ParentQuestionGroup, Me.Q2_Frame_TransomFrameMaterial)
                End If
            End If

            ' Reached whenever the window is not Nothing; if neither the local lookup nor the
            ' parent lookup produced a question, the answer field stays Nothing.
            If Not Me.Q2_Frame_TransomFrameMaterial Is Nothing Then
                Me.QV2_Frame_TransomFrameMaterialAnswer = Me.Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Same shape as InitQuestions1, but for the Unit Type group. The two methods write
            ' separate fields, so each one's results do not depend on the other's.
            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                Me.Q4_UnitType_MastergrainFrame = Me.Group3_UnitType.Questions("Mastergrain Frame")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q4_UnitType_MastergrainFrame Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", _
                    ParentQuestionGroup, Me.Q4_UnitType_MastergrainFrame)
                End If
            End If

            If Not Me.Q4_UnitType_MastergrainFrame Is Nothing Then
                Me.QV4_UnitType_MastergrainFrameAnswer = Me.Q4_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' The assignment has to come first because InitOtherFields and both question inits exit
        ''' early on a Nothing window. Passing Nothing gives an object whose question and answer
        ''' fields are all Nothing.
        ''' </summary>
        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()

            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of three Frame-group material questions (exterior, transom, interior) plus one
    ''' custom-formula flag pair, filled by a single question init.
    ''' </summary>
    Private Class WindowInfo_WNPE244
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing


        'Infrequently used customformulas
        Public CFNotSet_HasOutswingMainWindow As Boolean = True


        ''' <summary>
        ''' Starts False beside CFNotSet_HasOutswingMainWindow, which starts True; neither is
        ''' assigned within this class.
        ''' </summary>
        Public CF_HasOutswingMainWindow As Boolean

        ''' <summary>
        ''' A single Frame group lookup serves all three questions below, so a missing group leaves
        ''' all three to the parent fallback.
        ''' </summary>
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

        Public Q3_Frame_TransomFrameMaterial As Question
        Public QV3_Frame_TransomFrameMaterialAnswer As String

        Public Q4_Frame_InteriorFrameMaterial As Question
        Public QV4_Frame_InteriorFrameMaterialAnswer As String


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iPType = Me.oWindow.ProductType
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Only one group lookup is needed because all three questions live in the same Frame
            ' group.
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Me.Q2_Frame_ExteriorFrameMaterial = Me.Group1_Frame.Questions("Exterior Frame Material")
                Me.Q3_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions("Transom Frame Material")
                Me.Q4_Frame_InteriorFrameMaterial = Me.Group1_Frame.Questions("Interior Frame Material")
            End If

            ' All three fallbacks share one ParentQuestionGroup variable, and each is tried only
            ' for a question that is still Nothing. For example, if Frame holds the exterior and
            ' interior questions but not the transom one, only the transom question is requested
            ' from the parent.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", _
                    ParentQuestionGroup, Me.Q2_Frame_ExteriorFrameMaterial)
                End If
                If Me.Q3_Frame_TransomFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", _
                    ParentQuestionGroup, Me.Q3_Frame_TransomFrameMaterial)
                End If
                If Me.Q4_Frame_InteriorFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", _
                    ParentQuestionGroup, Me.Q4_Frame_InteriorFrameMaterial)
                End If
            End If

            ' Each answer is copied independently, so one missing question leaves only its own
            ' answer field Nothing while the other two are still filled.
            If Not Me.Q2_Frame_ExteriorFrameMaterial Is Nothing Then
                Me.QV2_Frame_ExteriorFrameMaterialAnswer = Me.Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Me.Q3_Frame_TransomFrameMaterial Is Nothing Then
                Me.QV3_Frame_TransomFrameMaterialAnswer = Me.Q3_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Not Me.Q4_Frame_InteriorFrameMaterial Is Nothing Then
                Me.QV4_Frame_InteriorFrameMaterialAnswer = Me.Q4_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Stores the window, copies its product type, then resolves the three Frame questions; the
        ''' order matters only because the init methods need oWindow set.
        ''' </summary>
        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()

            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot holding only the Unit Type group's mastergrain frame question and two flag pairs;
    ''' it keeps no product type, so the constructor goes straight to the question lookup.
    ''' </summary>
    Private Class WindowInfo_WNPE249
        Public oWindow As AWindow


        'Infrequently used customformulas
        Public CFNotSet_ICAP514 As Boolean = True


        ''' <summary>
        ''' False by default, next to a CFNotSet_ICAP514 flag that starts True; this class never
        ''' assigns either.
        ''' </summary>
        Public CF_ICAP514 As Boolean

        Public CFNotSet_ICAP263 As Boolean = True


        Public CF_ICAP263 As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MastergrainFrame As Question
        Public QV2_UnitType_MastergrainFrameAnswer As String


        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            ' The early exit leaves the group, question and answer all Nothing when the window is
            ' Nothing.
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Me.Q2_UnitType_MastergrainFrame = Me.Group1_UnitType.Questions("Mastergrain Frame")
            End If

            ' The parent window is asked only when the local Unit Type group did not yield the
            ' mastergrain frame question.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_UnitType_MastergrainFrame Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", _
                    ParentQuestionGroup, Me.Q2_UnitType_MastergrainFrame)
                End If
            End If

            ' The answer is read once here; a question found after construction would not update
            ' this field.
            If Not Me.Q2_UnitType_MastergrainFrame Is Nothing Then
                Me.QV2_UnitType_MastergrainFrameAnswer = Me.Q2_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' No InitOtherFields call here, since this class has no copied window properties; only the
        ''' question lookup follows the assignment.
        ''' </summary>
        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow


            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Same layout as WindowInfo_WNPE249 for the mastergrain frame question, differing only in its
    ''' first custom-formula flag pair.
    ''' </summary>
    Private Class WindowInfo_WNPE250
        Public oWindow As AWindow


        'Infrequently used customformulas
        Public CFNotSet_ICAP515 As Boolean = True


        ''' <summary>
        ''' Starts False with its CFNotSet_ICAP515 flag starting True; neither is set by the
        ''' constructor.
        ''' </summary>
        Public CF_ICAP515 As Boolean

        Public CFNotSet_ICAP263 As Boolean = True


        Public CF_ICAP263 As Boolean

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MastergrainFrame As Question
        Public QV2_UnitType_MastergrainFrameAnswer As String


        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Me.Q2_UnitType_MastergrainFrame = Me.Group1_UnitType.Questions("Mastergrain Frame")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_UnitType_MastergrainFrame Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Mastergrain Frame", _
                    ParentQuestionGroup, Me.Q2_UnitType_MastergrainFrame)
                End If
            End If

            ' Skipped when both the local and the parent lookup left the question Nothing, so the
            ' answer field then stays Nothing.
            If Not Me.Q2_UnitType_MastergrainFrame Is Nothing Then
                Me.QV2_UnitType_MastergrainFrameAnswer = Me.Q2_UnitType_MastergrainFrame.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow


            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot with the window's product type and the Frame group's transom material question
    ''' only, with no custom-formula flags.
    ''' </summary>
    Private Class WindowInfo_WNPE207
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iPType = Me.oWindow.ProductType
        End Sub

        ''' <summary>
        ''' Local Frame group lookup first; the parent fallback below applies only while the
        ''' question is still missing.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Me.Q2_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions("Transom Frame Material")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_Frame_TransomFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", _
                    ParentQuestionGroup, Me.Q2_Frame_TransomFrameMaterial)
                End If
            End If

            If Not Me.Q2_Frame_TransomFrameMaterial Is Nothing Then
                Me.QV2_Frame_TransomFrameMaterialAnswer = Me.Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Product type first, then the question lookup; both depend only on oWindow being set.
        ''' </summary>
        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()

            Me.InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the door panel and sidelite panel glass family questions, together with the
    ''' window's product type and its base product type as text, plus three flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNPE214
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Text form of the window's BaseProductType, set by InitOtherFields; it stays Nothing when
        ''' the window is Nothing.
        ''' </summary>
        Public sBasePType As String

        'Infrequently used customformulas
        Public CFNotSet_AcI755Cmts As Boolean = True


        Public CF_AcI755Cmts As Boolean

        Public CFNotSet_AcI873Cpto As Boolean = True


        Public CF_AcI873Cpto As Boolean

        Public CFNotSet_AcI873CMTO As Boolean = True


        Public CF_AcI873CMTO As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iPType = Me.oWindow.ProductType
            ' ToString is applied here, so the field stores text rather than the base product type
            ' value itself.
            Me.sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            ' The door panel and sidelite panel questions are resolved by separate methods with
            ' their own group lookups, so either can succeed while the other stays Nothing.
            Me.Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Me.Q2_DoorPanel_DoorGlassFamily = Me.Group1_DoorPanel.Questions("Door Glass Family")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", _
                    ParentQuestionGroup, Me.Q2_DoorPanel_DoorGlassFamily)
                End If
            End If

            If Not Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Me.Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Me.Q4_SidelitePanel_SideliteGlassFamily = Me.Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            ' The sidelite fallback uses its own local ParentQuestionGroup and does not depend on
            ' the door panel lookup in InitQuestions1.
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", _
                    ParentQuestionGroup, Me.Q4_SidelitePanel_SideliteGlassFamily)
                End If
            End If

            If Not Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                Me.QV4_SidelitePanel_SideliteGlassFamilyAnswer = Me.Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Runs the window property copy and then both panel lookups, each of which needs oWindow
        ''' already assigned.
        ''' </summary>
        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()

            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same door and sidelite glass family lookups as WindowInfo_WNPE214, with the window's
    ''' SeriesID also copied and five flag pairs instead of three.
    ''' </summary>
    Private Class WindowInfo_WNPE215
        Public oWindow As AWindow
        ''' <summary>
        ''' Integer copy of the window's SeriesID; it stays 0 when the window is Nothing, since
        ''' InitOtherFields returns before assigning it.
        ''' </summary>
        Public iSeriesID As Integer
        Public iPType As ProductTypes = Nothing
        Public sBasePType As String

        'Infrequently used customformulas
        Public CFNotSet_P214IAc As Boolean = True


        Public CF_P214IAc As Boolean

        Public CFNotSet_IsThisAHingeDoor As Boolean = True


        Public CF_IsThisAHingeDoor As Boolean

        Public CFNotSet_AcI873Cpts As Boolean = True


        Public CF_AcI873Cpts As Boolean

        Public CFNotSet_AcI873Cmts As Boolean = True


        Public CF_AcI873Cmts As Boolean

        Public CFNotSet_AcI873CMTO As Boolean = True


        Public CF_AcI873CMTO As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_DoorGlassFamily As Question
        Public QV2_DoorPanel_DoorGlassFamilyAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassFamily As Question
        Public QV4_SidelitePanel_SideliteGlassFamilyAnswer As String


        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Exit Sub
            ' Series, product type and base product type are all read from the same window in one
            ' pass, with no lookups between them.
            Me.iSeriesID = Me.oWindow.SeriesID
            Me.iPType = Me.oWindow.ProductType
            Me.sBasePType = Me.oWindow.BaseProductType.ToString
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                Me.Q2_DoorPanel_DoorGlassFamily = Me.Group1_DoorPanel.Questions("Door Glass Family")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                ' Asked only when there is a parent and the local Door Panel group did not supply
                ' the question.
                If Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Door Glass Family", _
                    ParentQuestionGroup, Me.Q2_DoorPanel_DoorGlassFamily)
                End If
            End If

            If Not Me.Q2_DoorPanel_DoorGlassFamily Is Nothing Then
                Me.QV2_DoorPanel_DoorGlassFamilyAnswer = Me.Q2_DoorPanel_DoorGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                Me.Q4_SidelitePanel_SideliteGlassFamily = Me.Group3_SidelitePanel.Questions("Sidelite Glass Family")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Family", _
                    ParentQuestionGroup, Me.Q4_SidelitePanel_SideliteGlassFamily)
                End If
            End If

            If Not Me.Q4_SidelitePanel_SideliteGlassFamily Is Nothing Then
                Me.QV4_SidelitePanel_SideliteGlassFamilyAnswer = Me.Q4_SidelitePanel_SideliteGlassFamily.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()

            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the glass moulding questions for the door panel and the sidelite panel, with
    ''' three flag pairs and no copied window properties.
    ''' </summary>
    Private Class WindowInfo_WNPE216
        Public oWindow As AWindow


        'Infrequently used customformulas
        Public CFNotSet_IsGlassMouldingShaped As Boolean = True


        Public CF_IsGlassMouldingShaped As Boolean

        Public CFNotSet_AcI907Cincluded As Boolean = True


        Public CF_AcI907Cincluded As Boolean

        Public CFNotSet_AcI907Cpto As Boolean = True


        Public CF_AcI907Cpto As Boolean

        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_GlassMoulding As Question
        Public QV2_DoorPanel_GlassMouldingAnswer As String

        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteGlassMoulding As Question
        Public QV4_SidelitePanel_SideliteGlassMouldingAnswer As String


        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_DoorPanel = Me.oWindow.QuestionGroups("Door Panel")
            If Not Group1_DoorPanel Is Nothing Then
                ' The door panel question is named Glass Moulding, while the sidelite one below is
                ' Sidelite Glass Moulding; the fallback uses the same names as the local lookup.
                Me.Q2_DoorPanel_GlassMoulding = Me.Group1_DoorPanel.Questions("Glass Moulding")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_DoorPanel_GlassMoulding Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Door Panel", "Glass Moulding", _
                    ParentQuestionGroup, Me.Q2_DoorPanel_GlassMoulding)
                End If
            End If

            If Not Me.Q2_DoorPanel_GlassMoulding Is Nothing Then
                Me.QV2_DoorPanel_GlassMouldingAnswer = Me.Q2_DoorPanel_GlassMoulding.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group3_SidelitePanel = Me.oWindow.QuestionGroups("Sidelite Panel")
            If Not Group3_SidelitePanel Is Nothing Then
                ' The sidelite group uses its own question name, so a change here has to be
                ' matched in the FindQuestion call below.
                Me.Q4_SidelitePanel_SideliteGlassMoulding = Me.Group3_SidelitePanel.Questions("Sidelite Glass Moulding")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite Glass Moulding", _
                    ParentQuestionGroup, Me.Q4_SidelitePanel_SideliteGlassMoulding)
                End If
            End If

            If Not Me.Q4_SidelitePanel_SideliteGlassMoulding Is Nothing Then
                Me.QV4_SidelitePanel_SideliteGlassMouldingAnswer = Me.Q4_SidelitePanel_SideliteGlassMoulding.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Goes straight from storing the window to the two lookups, because this class has no
        ''' InitOtherFields.
        ''' </summary>
        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of the transom frame material question and the Unit Type question from the Unit
    ''' Type group, with no flags or window properties.
    ''' </summary>
    Private Class WindowInfo_WNPE217
        Public oWindow As AWindow

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_Frame = Me.oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Me.Q2_Frame_TransomFrameMaterial = Me.Group1_Frame.Questions("Transom Frame Material")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_Frame_TransomFrameMaterial Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", _
                    ParentQuestionGroup, Me.Q2_Frame_TransomFrameMaterial)
                End If
            End If

            If Not Me.Q2_Frame_TransomFrameMaterial Is Nothing Then
                Me.QV2_Frame_TransomFrameMaterialAnswer = Me.Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()> _
            Private Sub InitQuestions2()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group3_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Not Group3_UnitType Is Nothing Then
                ' The group and the question are both named Unit Type; the first name selects the
                ' group and the second the question inside it, and the parent fallback passes both
                ' in the same order.
                Me.Q4_UnitType_UnitType = Me.Group3_UnitType.Questions("Unit Type")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q4_UnitType_UnitType Is Nothing Then
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", _
                    ParentQuestionGroup, Me.Q4_UnitType_UnitType)
                End If
            End If

            If Not Me.Q4_UnitType_UnitType Is Nothing Then
                Me.QV4_UnitType_UnitTypeAnswer = Me.Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        ''' <summary>
        ''' Both lookups need oWindow assigned first; each one writes only its own group, question
        ''' and answer fields.
        ''' </summary>
        <JitInPKCaching()> _
      Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub
    End Class

    Partial Private Class WindowInfo_WNPE236
        ''' <summary>
        ''' Read by InitQuestions1, which checks it for Nothing before any group lookup.
        ''' </summary>
        Public oWindow As AWindow

        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String

        ''' <summary>
        ''' InitQuestions1 below fills only the product branding question, so this group and the
        ''' four color questions stay Nothing unless other code assigns them.
        ''' </summary>
        Public Group3_ColorFinish As QuestionGroup
        Public Q4_ColorFinish_ExteriorPaintColor As Question
        Public QV4_ColorFinish_ExteriorPaintColorAnswer As String

        Public Q5_ColorFinish_ExteriorSlabStandardColor As Question
        Public QV5_ColorFinish_ExteriorSlabStandardColorAnswer As String

        Public Q6_ColorFinish_InteriorPaintColor As Question
        Public QV6_ColorFinish_InteriorPaintColorAnswer As String

        Public Q7_ColorFinish_InteriorSlabColor As Question
        Public QV7_ColorFinish_InteriorSlabColorAnswer As String


        ''' <summary>
        ''' Product branding is resolved with the same local lookup, parent fallback and one-time
        ''' answer copy used for every other question in these classes.
        ''' </summary>
        <JitInPKCaching()> _
            Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Exit Sub
            Me.Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Me.Q2_UnitType_ProductBranding = Me.Group1_UnitType.Questions("Product Branding")
            End If

            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim ParentQuestionGroup As QuestionGroup = Nothing
                If Me.Q2_UnitType_ProductBranding Is Nothing Then
                    ' Used only when the window has a parent and the local Unit Type group lacked
                    ' the product branding question.
                    Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", _
                    ParentQuestionGroup, Me.Q2_UnitType_ProductBranding)
                End If
            End If

            If Not Me.Q2_UnitType_ProductBranding Is Nothing Then
                ' A String snapshot taken here; nothing in this method refreshes it later.
                Me.QV2_UnitType_ProductBrandingAnswer = Me.Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub

    End Class

End Class
