' Wraps configurator windows and one grille application in small private holder classes, each of
' which reads the question answers and window properties it needs once, at construction. Each
' constructor stores the object, then calls its init routines in a fixed order. Every routine
' returns at once when the stored object is Nothing, so the fields keep their defaults. A question
' is looked up first through a named group on the window itself. Only if that fails and a parent
' window exists is it looked up through the parent's FindQuestion. The backend name of the current
' answer is then copied into a string field, so later reads see a snapshot rather than the live
' question.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Implementation"
    ''' <summary>
    ''' Captures the series ID and the "Glazing Method" answer from the "Glass" group of one window.
    ''' Fields are public and set only by the constructor path, so a caller reads them directly
    ''' after construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE895
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' CFNotSet_ starts True and its CF_ partner starts False. Neither is assigned by any
        ''' method of this class.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        ''' <summary>
        ''' Stays Nothing when the question is found neither in the window's group nor through the
        ''' parent window, so readers must handle Nothing as well as a backend name.
        ''' </summary>
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            ' With no window, every field keeps its default: iSeriesID reads 0 and all question
            ' fields stay Nothing.
            If oWindow Is Nothing Then Exit Sub

            ' Copied once, so a later change to the window's SeriesID is not reflected here.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The code allows this indexer to yield Nothing and guards the question lookup on
            ' that, rather than indexing into a missing group.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not (Group1_Glass Is Nothing) Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                ' The fallback searches oWindow.ParentWindow, not oWindow, and runs only when a
                ' parent is set. A top-level window whose "Glass" group lacks the question
                ' therefore ends with Nothing. oDummyG only fills the group slot of FindQuestion,
                ' and its value is not read afterwards.
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' The lowercase name is the same field as Q2_Glass_GlazingMethod, because Visual
                ' Basic identifiers are case-insensitive. The field itself is handed over as the
                ' last argument. The Nothing test keeps a question already found in the group from
                ' being replaced by the parent's.
                If q2_glass_glazingmethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oDummyG, q2_glass_glazingmethod)

            End If

            ' Stores the backend name of the current answer, not the question object. Example:
            ' question found in the group gives that backend name here; found nowhere gives
            ' Nothing.
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Me.oWindow must be assigned before these calls, because each routine tests it first.
            ' The two routines write disjoint fields, so swapping them would not change the
            ' result.
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Same fields and the same lookups as WindowInfo_WNAIE895, but a separate type, so an edit to
    ''' one holder is not picked up by the other.
    ''' </summary>
    Private Class WindowInfo_WNAIE869
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' CFNotSet_ starts True and CF_ False. No method here assigns either.
        ''' </summary>
        Public CFNotSet_DoesAssemblyNameContainInteriorRow As Boolean = True
        Public CF_DoesAssemblyNameContainInteriorRow As Boolean
        Public Group1_Glass As WeltaRia.QuestionGroup
        Public Q2_Glass_GlazingMethod As WeltaRia.Question
        Public QV2_Glass_GlazingMethodAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Snapshot of SeriesID, left at 0 when oWindow is Nothing.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Looks up "Glass" on the window itself first, and the parent is consulted only if the
            ' question is still missing.
            Group1_Glass = oWindow.QuestionGroups("Glass")
            If Not (Group1_Glass Is Nothing) Then
                Q2_Glass_GlazingMethod = Group1_Glass.Questions("Glazing Method")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' Runs only with a parent window and only when the group lookup left the field
                ' Nothing.
                If q2_glass_glazingmethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Glass", "Glazing Method", oDummyG, q2_glass_glazingmethod)

            End If

            ' Found nowhere means QV2_Glass_GlazingMethodAnswer stays Nothing.
            If Not Q2_Glass_GlazingMethod Is Nothing Then QV2_Glass_GlazingMethodAnswer = Q2_Glass_GlazingMethod.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' The order matches the other holders. The stored window is required before either
            ' init routine can read anything.
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Wraps an AGrilleApp instead of a window and reads no questions at all. Its only derived
    ''' value is the GAI number.
    ''' </summary>
    Private Class GrilleAppInfo_WNAIE869
        Public ga As WeltaRia.AGrilleApp
        Public iGAI As Integer

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If ga Is Nothing Then Exit Sub

            ' Copied once. With ga Nothing, the guard above leaves iGAI at 0, which cannot be told
            ' apart from a real GAI of 0.
            iGAI = ga.GAI

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal ga As WeltaRia.AGrilleApp)
            ' Must be stored before InitOtherFields, which reads ga.
            Me.ga = ga
            InitOtherFields()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Captures two "Frame" answers and one "Unit Type" answer. There is no InitOtherFields, so no
    ''' window property besides the questions is copied.
    ''' </summary>
    Private Class WindowInfo_WNAIE678
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' CFNotSet_ starts True and CF_ False. Nothing in this class assigns them.
        ''' </summary>
        Public CFNotSet_IsExtJambG7P25 As Boolean = True
        Public CF_IsExtJambG7P25 As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
        Public Q3_Frame_BrickmouldorNailFin As WeltaRia.Question
        Public QV3_Frame_BrickmouldorNailFinAnswer As String
        Public Group4_UnitType As WeltaRia.QuestionGroup
        Public Q5_UnitType_SwingOrientation As WeltaRia.Question
        Public QV5_UnitType_SwingOrientationAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' One group lookup serves both Frame questions. If the group is Nothing, both
            ' questions fall through to the parent search.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
                ' Looked up independently of the question above, so either one can be found here
                ' while the other is not.
                Q3_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                ' One dummy group variable is shared by both FindQuestion calls below. Each call
                ' may overwrite it, and neither reads it.
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                If q2_frame_exteriorframematerial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oDummyG, q2_frame_exteriorframematerial)
                ' Guarded separately from the call above, so only the missing question is searched
                ' for on the parent.
                If q3_frame_brickmouldornailfin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oDummyG, q3_frame_brickmouldornailfin)

            End If

            ' Example: "Exterior Frame Material" found in the Frame group and "Brickmould or Nail
            ' Fin" found only on the parent fill both answers. With no parent window, QV3 stays
            ' Nothing while QV2 is still set.
            If Not Q2_Frame_ExteriorFrameMaterial Is Nothing Then QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName
            If Not Q3_Frame_BrickmouldorNailFin Is Nothing Then QV3_Frame_BrickmouldorNailFinAnswer = Q3_Frame_BrickmouldorNailFin.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' The second routine repeats the pattern for the "Unit Type" group. Its numbering
            ' continues from Q3, which is why the group is Group4.
            Group4_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group4_UnitType Is Nothing) Then
                Q5_UnitType_SwingOrientation = Group4_UnitType.Questions("Swing Orientation")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' Searches the parent only when the "Unit Type" group lacks "Swing Orientation" or
                ' is missing.
                If q5_unittype_swingorientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oDummyG, q5_unittype_swingorientation)

            End If

            If Not Q5_UnitType_SwingOrientation Is Nothing Then QV5_UnitType_SwingOrientationAnswer = Q5_UnitType_SwingOrientation.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            ' Frame questions are read before Unit Type. Both routines depend only on oWindow, so
            ' their order does not affect the values.
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Reads only the "Exterior Frame Material" answer from the "Frame" group. It has no other
    ''' window properties and no CF_ fields.
    ''' </summary>
    Private Class WindowInfo_WNAIE953
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' A missing "Frame" group skips straight to the parent fallback.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_ExteriorFrameMaterial = Group1_Frame.Questions("Exterior Frame Material")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' Passes the field itself so a parent-level match can land in it. The field is
                ' skipped when the group already supplied the question.
                If q2_frame_exteriorframematerial Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Exterior Frame Material", oDummyG, q2_frame_exteriorframematerial)

            End If

            ' Left Nothing when neither lookup produced a question.
            If Not Q2_Frame_ExteriorFrameMaterial Is Nothing Then QV2_Frame_ExteriorFrameMaterialAnswer = Q2_Frame_ExteriorFrameMaterial.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Reads only the "Brickmould or Nail Fin" answer from the "Frame" group, using the same
    ''' group-then-parent lookup.
    ''' </summary>
    Private Class WindowInfo_WNAIE952
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_BrickmouldorNailFin As WeltaRia.Question
        Public QV2_Frame_BrickmouldorNailFinAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_BrickmouldorNailFin = Group1_Frame.Questions("Brickmould or Nail Fin")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' The parent is searched only when a parent exists and the group lookup failed.
                If q2_frame_brickmouldornailfin Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Brickmould or Nail Fin", oDummyG, q2_frame_brickmouldornailfin)

            End If

            ' Holds the backend name exactly as returned. No comparison or parsing happens here.
            If Not Q2_Frame_BrickmouldorNailFin Is Nothing Then QV2_Frame_BrickmouldorNailFinAnswer = Q2_Frame_BrickmouldorNailFin.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Reads only the "Jamb Width" answer from the "Frame" group.
    ''' </summary>
    Private Class WindowInfo_WNAIE954
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_JambWidth As WeltaRia.Question
        Public QV2_Frame_JambWidthAnswer As String

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not (Group1_Frame Is Nothing) Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                If q2_frame_jambwidth Is Nothing Then oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oDummyG, q2_frame_jambwidth)

            End If

            ' The answer is kept as the backend-name string. Any numeric use must convert it where
            ' it is read.
            If Not Q2_Frame_JambWidth Is Nothing Then QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Captures the product configuration, the "Level 40 Security Package" hardware answer and the
    ''' swing orientation. It carries fourteen CF_/CFNotSet_ pairs, none of which is assigned by its
    ''' own methods.
    ''' </summary>
    Private Class WindowInfo_WNAIE537
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Keeps the 0 default when oWindow is Nothing, because InitOtherFields exits before
        ''' assigning.
        ''' </summary>
        Public iPConf As WeltaRia.ProductConfigurations = 0
        ''' <summary>
        ''' Each pair starts with CFNotSet_ True and CF_ False.
        ''' </summary>
        Public CFNotSet_A11I519Clt As Boolean = True
        Public CF_A11I519Clt As Boolean
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I519Crt As Boolean = True
        Public CF_A11I519Crt As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Crt As Boolean = True
        Public CF_A11I520Crt As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Crt As Boolean = True
        Public CF_A11I521Crt As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Crt As Boolean = True
        Public CF_A11I522Crt As Boolean
        Public CFNotSet_A11I519Csl As Boolean = True
        Public CF_A11I519Csl As Boolean
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean
        Public CFNotSet_AcI532Chngw As Boolean = True
        Public CF_AcI532Chngw As Boolean
        Public CFNotSet_AcI532Cwhng As Boolean = True
        Public CF_AcI532Cwhng As Boolean
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_Level40SecurityPackage As WeltaRia.Question
        Public QV2_Hardware_Level40SecurityPackageAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_SwingOrientation As WeltaRia.Question
        Public QV4_UnitType_SwingOrientationAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Copied once at construction. A later change to the window's configuration is not
            ' reflected.
            iPConf = oWindow.ProductConfiguration

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' The "Hardware" and "Unit Type" questions are read by separate routines, each with
            ' its own group lookup and parent fallback.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not (Group1_Hardware Is Nothing) Then
                Q2_Hardware_Level40SecurityPackage = Group1_Hardware.Questions("Level 40 Security Package")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' Only a missing question triggers the parent search. A question found in the
                ' group is kept.
                If q2_hardware_level40securitypackage Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Level 40 Security Package", oDummyG, q2_hardware_level40securitypackage)

            End If

            ' Nothing if both lookups fail.
            If Not Q2_Hardware_Level40SecurityPackage Is Nothing Then QV2_Hardware_Level40SecurityPackageAnswer = Q2_Hardware_Level40SecurityPackage.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group3_UnitType Is Nothing) Then
                Q4_UnitType_SwingOrientation = Group3_UnitType.Questions("Swing Orientation")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' Uses the "Unit Type" / "Swing Orientation" pair of names for the parent search,
                ' matching the group lookup above.
                If q4_unittype_swingorientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oDummyG, q4_unittype_swingorientation)

            End If

            If Not Q4_UnitType_SwingOrientation Is Nothing Then QV4_UnitType_SwingOrientationAnswer = Q4_UnitType_SwingOrientation.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' InitOtherFields, then Hardware, then Unit Type. All three rely only on the stored
            ' window, so none depends on another's output.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Captures the series ID and the "Commodity Door" answer from "Unit Type".
    ''' </summary>
    Private Class WindowInfo_WNAIE1002
        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_CommodityDoor As WeltaRia.Question
        Public QV2_UnitType_CommodityDoorAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Left at 0 when there is no window.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group1_UnitType Is Nothing) Then
                Q2_UnitType_CommodityDoor = Group1_UnitType.Questions("Commodity Door")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' Searches the parent only when one exists and the group lookup returned no
                ' question.
                If q2_unittype_commoditydoor Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Commodity Door", oDummyG, q2_unittype_commoditydoor)

            End If

            ' Example: with no "Unit Type" group and no parent window, this line is skipped and
            ' the answer stays Nothing.
            If Not Q2_UnitType_CommodityDoor Is Nothing Then QV2_UnitType_CommodityDoorAnswer = Q2_UnitType_CommodityDoor.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Captures both product type and product configuration, two "Unit Type" answers and one
    ''' "Hardware" answer. It carries the same fourteen CF_/CFNotSet_ pairs as WindowInfo_WNAIE537.
    ''' </summary>
    Private Class WindowInfo_WNAIE648
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Both enum fields keep 0 when oWindow is Nothing.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = 0
        Public iPConf As WeltaRia.ProductConfigurations = 0
        Public CFNotSet_A11I519Clt As Boolean = True
        Public CF_A11I519Clt As Boolean
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I519Crt As Boolean = True
        Public CF_A11I519Crt As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Crt As Boolean = True
        Public CF_A11I520Crt As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Crt As Boolean = True
        Public CF_A11I521Crt As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Crt As Boolean = True
        Public CF_A11I522Crt As Boolean
        Public CFNotSet_A11I519Csl As Boolean = True
        Public CF_A11I519Csl As Boolean
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean
        Public CFNotSet_AcI532Chngw As Boolean = True
        Public CF_AcI532Chngw As Boolean
        Public CFNotSet_AcI532Cwhng As Boolean = True
        Public CF_AcI532Cwhng As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_SwingOrientation As WeltaRia.Question
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Q3_UnitType_DirectSetSideliteOptions As WeltaRia.Question
        Public QV3_UnitType_DirectSetSideliteOptionsAnswer As String
        Public Group4_Hardware As WeltaRia.QuestionGroup
        Public Q5_Hardware_HingesonSidelite As WeltaRia.Question
        Public QV5_Hardware_HingesonSideliteAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Both values are read in the same routine, so they come from the same moment of the
            ' window's state.
            iPType = oWindow.ProductType
            iPConf = oWindow.ProductConfiguration

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' One "Unit Type" lookup serves both questions read below.
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group1_UnitType Is Nothing) Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
                ' Read independently of "Swing Orientation", so either one may need the parent
                ' fallback on its own.
                Q3_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                ' Shared by both calls below, and its contents are never read.
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                If q2_unittype_swingorientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oDummyG, q2_unittype_swingorientation)
                ' Guarded on its own field, so a found "Swing Orientation" does not stop this
                ' search, or the other way round.
                If q3_unittype_directsetsideliteoptions Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", oDummyG, q3_unittype_directsetsideliteoptions)

            End If

            ' Each answer is set only when its own question was found. One can be Nothing while
            ' the other holds a backend name.
            If Not Q2_UnitType_SwingOrientation Is Nothing Then QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            If Not Q3_UnitType_DirectSetSideliteOptions Is Nothing Then QV3_UnitType_DirectSetSideliteOptionsAnswer = Q3_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            ' The hardware question lives in a separate routine with its own group variable and
            ' fallback.
            Group4_Hardware = oWindow.QuestionGroups("Hardware")
            If Not (Group4_Hardware Is Nothing) Then
                Q5_Hardware_HingesonSidelite = Group4_Hardware.Questions("Hinges on Sidelite")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' The parent search uses the group name "Hardware", so a question stored under
                ' another group name on the parent is not reached by this call.
                If q5_hardware_hingesonsidelite Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinges on Sidelite", oDummyG, q5_hardware_hingesonsidelite)

            End If

            ' Nothing when neither lookup found "Hinges on Sidelite".
            If Not Q5_Hardware_HingesonSidelite Is Nothing Then QV5_Hardware_HingesonSideliteAnswer = Q5_Hardware_HingesonSidelite.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Window properties are copied first, then the Unit Type answers, then Hardware. Each
            ' step only reads oWindow.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    ''' <summary>
    ''' Captures the product configuration, the "Hinge Type" answer, and the "Swing Orientation" and
    ''' "Mulling Construction Method" answers from "Unit Type". It carries the same fourteen
    ''' CF_/CFNotSet_ pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE28
        Public oWindow As WeltaRia.AWindow
        ''' <summary>
        ''' Keeps 0 when there is no window.
        ''' </summary>
        Public iPConf As WeltaRia.ProductConfigurations = 0
        Public CFNotSet_A11I519Clt As Boolean = True
        Public CF_A11I519Clt As Boolean
        Public CFNotSet_A11I517C1 As Boolean = True
        Public CF_A11I517C1 As Boolean
        Public CFNotSet_A11I519Crt As Boolean = True
        Public CF_A11I519Crt As Boolean
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I520Crt As Boolean = True
        Public CF_A11I520Crt As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I521Crt As Boolean = True
        Public CF_A11I521Crt As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public CFNotSet_A11I522Crt As Boolean = True
        Public CF_A11I522Crt As Boolean
        Public CFNotSet_A11I519Csl As Boolean = True
        Public CF_A11I519Csl As Boolean
        Public CFNotSet_IsHingedOnLeftSL As Boolean = True
        Public CF_IsHingedOnLeftSL As Boolean
        Public CFNotSet_IsHingedOnRightSL As Boolean = True
        Public CF_IsHingedOnRightSL As Boolean
        Public CFNotSet_AcI532Chngw As Boolean = True
        Public CF_AcI532Chngw As Boolean
        Public CFNotSet_AcI532Cwhng As Boolean = True
        Public CF_AcI532Cwhng As Boolean
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_HingeType As WeltaRia.Question
        Public QV2_Hardware_HingeTypeAnswer As String
        Public Group3_UnitType As WeltaRia.QuestionGroup
        Public Q4_UnitType_SwingOrientation As WeltaRia.Question
        Public QV4_UnitType_SwingOrientationAnswer As String
        Public Q5_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV5_UnitType_MullingConstructionMethodAnswer As String

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub

            ' Snapshot taken once during construction.
            iPConf = oWindow.ProductConfiguration

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' Looks in the window's own "Hardware" group first.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not (Group1_Hardware Is Nothing) Then
                Q2_Hardware_HingeType = Group1_Hardware.Questions("Hinge Type")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' Reached only with a parent window and a still-missing "Hinge Type".
                If q2_hardware_hingetype Is Nothing Then oWindow.ParentWindow.FindQuestion("Hardware", "Hinge Type", oDummyG, q2_hardware_hingetype)

            End If

            ' Nothing if "Hinge Type" was found in neither place.
            If Not Q2_Hardware_HingeType Is Nothing Then QV2_Hardware_HingeTypeAnswer = Q2_Hardware_HingeType.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not (Group3_UnitType Is Nothing) Then
                Q4_UnitType_SwingOrientation = Group3_UnitType.Questions("Swing Orientation")
                ' Both questions come from the same group object. If that group is Nothing, both
                ' go to the parent search.
                Q5_UnitType_MullingConstructionMethod = Group3_UnitType.Questions("Mulling Construction Method")
            End If

            'if not found in group, look at the whole window
            If Not oWindow.ParentWindow Is Nothing Then
                Dim oDummyG As WeltaRia.QuestionGroup = Nothing
                ' Two independent guarded searches. A parent match for one does not affect the
                ' other.
                If q4_unittype_swingorientation Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", oDummyG, q4_unittype_swingorientation)
                If q5_unittype_mullingconstructionmethod Is Nothing Then oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oDummyG, q5_unittype_mullingconstructionmethod)

            End If

            ' Each answer is set only for its own found question, so either may remain Nothing.
            If Not Q4_UnitType_SwingOrientation Is Nothing Then QV4_UnitType_SwingOrientationAnswer = Q4_UnitType_SwingOrientation.CurrentAnswerBackendName
            If Not Q5_UnitType_MullingConstructionMethod Is Nothing Then QV5_UnitType_MullingConstructionMethodAnswer = Q5_UnitType_MullingConstructionMethod.CurrentAnswerBackendName

        End Sub

        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            ' Same order as the other window holders. The stored window is set before any routine
            ' reads it.
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()

        End Sub

    End Class
#End Region 'Implementation

#Region "Implementation"
    Partial Private Class WindowInfo_WNAIE654
        ''' <summary>
        ''' This block declares only the window and the "Frame" / "Exterior Frame Material" fields,
        ''' with no constructor or init routine. Nothing in it assigns them, so they hold their
        ''' defaults until set.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_ExteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String

    End Class
#End Region 'Implementation

End Class
