' Builds, for one AWindow at a time, small holder objects that copy selected data from that
' window, with each nested WindowInfo class copying its own selection. Every constructor stores
' the window first and then runs its Init methods. Each Init method exits at once when the window
' is Nothing, which leaves fields at their defaults. InitOtherFields copies the series ID, and in
' one class the product type. Each InitQuestions method looks up a named group and question on the
' window, falls back to the parent window's FindQuestion when that yields nothing, and keeps the
' current answer's backend name. Everything is read once at construction, and the nested classes
' share no state, so each instance is an independent snapshot.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPE492

        ''' <summary>
        ''' Starts True on every new instance, and neither the constructor nor InitQuestions1
        ''' changes it.
        ''' </summary>
        Public CFNotSet_AcI631Cmo As Boolean = True '11-Apr-2023 TFS # 14790

        ''' <summary>
        ''' Resolves Hardware/Footlock and caches its answer. Example: a window with no "Hardware"
        ''' group whose parent has the question ends with Group1_Hardware Nothing, the question
        ''' supplied through the parent, and the answer taken from that question.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' Without a window there is nothing to search, so the group, question and answer keep
            ' their default values.
            If oWindow Is Nothing Then Exit Sub

            ' The result is tested for Nothing before use, and a Nothing result leaves the
            ' question unset, which hands the search to the parent window.
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Group1_Hardware IsNot Nothing Then
                Q2_Hardware_Footlock = Group1_Hardware.Questions("Footlock")
            End If
            ' The fallback needs a parent, so a window without one and without a local question
            ' ends with no answer.
            If oWindow.ParentWindow IsNot Nothing Then
                ' Passed to FindQuestion together with the question, and its value is never read
                ' afterward.
                Dim parentGroup As QuestionGroup = Nothing

                ' The window's own question takes precedence, and the parent is consulted only
                ' when the local group did not supply one.
                If Q2_Hardware_Footlock Is Nothing Then
                    ' The field itself is passed in, and the test below reads it again, so a
                    ' question reached through the parent is handled exactly like a local one.
                    oWindow.ParentWindow.FindQuestion("Hardware", "Footlock", parentGroup, Q2_Hardware_Footlock)
                End If

            End If
            ' When neither lookup produced a question, the answer is not assigned and keeps its
            ' default.
            If Q2_Hardware_Footlock IsNot Nothing Then
                ' Captures the answer as it stands now, so a later change to the question needs a
                ' new instance to be seen.
                QV2_Hardware_FootlockAnswer = Q2_Hardware_Footlock.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' The window is stored before InitQuestions1 runs because that method reads oWindow and
        ''' would exit at once if it were unset.
        ''' </summary>
        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub
    End Class

    ''' <summary>
    ''' Holds a window and the series ID copied from it when the object is built.
    ''' </summary>
    Private Class WindowInfo_WNPE481

        Public oWindow As AWindow


        ''' <summary>
        ''' Stays 0 when the constructor receives Nothing, because InitOtherFields exits before
        ''' assigning it.
        ''' </summary>
        Public iSeriesID As Integer

        ''' <summary>
        ''' Copies SeriesID once and is called only from the constructor, after oWindow has been
        ''' assigned.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Assigning the field first is required because the guard in InitOtherFields tests it.
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID and the answer to Frame/Interior Frame Material, using the same
    ''' local-then-parent search as the other question lookups in this class.
    ''' </summary>
    Private Class WindowInfo_WNPE487

        Public oWindow As AWindow


        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        ''' <summary>
        ''' Stays Nothing unless the question is found, either in the window's own Frame group or
        ''' through the parent.
        ''' </summary>
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Example: a window whose Frame group lacks "Interior Frame Material" but whose parent has
        ''' it skips the local assignment, fills the question through the parent, and then stores
        ''' the parent question's backend name.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            ' The parent search runs only when a parent exists, and inside it only when the local
            ' lookup failed.
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", parentGroup, Q2_Frame_InteriorFrameMaterial)
                End If

            End If
            ' Guards the read of CurrentAnswerBackendName, which would fail on a Nothing question.
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' The two Init methods write separate fields and read none of each other's, so their
            ' order has no effect on the result.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Has the same fields and lookups as WNPE487, but the instances share nothing, so each keeps
    ''' its own copy of the answer.
    ''' </summary>
    Private Class WindowInfo_WNPE486

        Public oWindow As AWindow


        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Integer default 0 remains whenever the window is Nothing.
            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Searches the window's Frame group first and the parent second, then keeps the backend
        ''' name of whichever question was found.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' Runs only when the local group was missing or had no such question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", parentGroup, Q2_Frame_InteriorFrameMaterial)
                End If

            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                ' Assigned once, so it reflects the answer at construction time.
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Must precede both Init calls, since each checks oWindow before doing anything.
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class

    ''' <summary>
    ''' Keeps only the window and its series ID.
    ''' </summary>
    Private Class WindowInfo_WNPE485

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Read once, so a later change to the window's series is not reflected here.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Another Frame/Interior Frame Material holder, with the same precedence: local group first,
    ''' then parent.
    ''' </summary>
    Private Class WindowInfo_WNPE484

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' An absent window leaves all three question-related fields at their defaults.
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' Uses the same group and question names as the local lookup, so both searches
                    ' look for the same question.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", parentGroup, Q2_Frame_InteriorFrameMaterial)
                End If

            End If
            If Q2_Frame_InteriorFrameMaterial IsNot Nothing Then
                ' A question found with no current answer still leads to this assignment, and the
                ' field then holds whatever CurrentAnswerBackendName returns.
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Window first, then series ID, then the question search.
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Series-only holder, built the same way as WNPE485.
    ''' </summary>
    Private Class WindowInfo_WNPE488

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copied only after the guard confirms a window.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID plus one flag pair, and neither flag is assigned by this class's methods.
    ''' </summary>
    Private Class WindowInfo_WNPE477

        Public oWindow As AWindow

        Public iSeriesID As Integer

        ''' <summary>
        ''' Starts True while its paired value below starts False.
        ''' </summary>
        Public CFNotSet_StockPartSartsWith286R As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_StockPartSartsWith286R As Boolean '15-Apr-2023 TFS # 14972


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Filled only when a window is supplied.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Stores just the window and three flag pairs. It has no Init methods, so it captures no
    ''' series ID or answers.
    ''' </summary>
    Private Class WindowInfo_WNPE479

        Public oWindow As AWindow

        ''' <summary>
        ''' Each CFNotSet_ field starts True and each CF_ field starts False, and construction
        ''' leaves all six as declared.
        ''' </summary>
        Public CFNotSet_StockPartSartsWith285R As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_StockPartSartsWith285R As Boolean '15-Apr-2023 TFS # 14972

        Public CFNotSet_AcI820Cms As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_AcI820Cms As Boolean '15-Apr-2023 TFS # 14972

        Public CFNotSet_AcI821Cfx As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_AcI821Cfx As Boolean '15-Apr-2023 TFS # 14972

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The only work done at construction, so the window must be read through oWindow when
            ' other data is needed.
            Me.oWindow = oWindow

        End Sub
    End Class

    ''' <summary>
    ''' Built like WNPE479, with the same field layout and a different set of flag names.
    ''' </summary>
    Private Class WindowInfo_WNPE478

        Public oWindow As AWindow

        Public CFNotSet_StockPartSartsWith286R As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_StockPartSartsWith286R As Boolean '15-Apr-2023 TFS # 14972

        ''' <summary>
        ''' Starts True, with its companion CF_AcI819Cms starting False.
        ''' </summary>
        Public CFNotSet_AcI819Cms As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_AcI819Cms As Boolean '15-Apr-2023 TFS # 14972

        Public CFNotSet_AcI821Cfx As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_AcI821Cfx As Boolean '15-Apr-2023 TFS # 14972

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The flags are not touched here, so they keep their initial values.
            Me.oWindow = oWindow

        End Sub
    End Class

    ''' <summary>
    ''' Series-only holder.
    ''' </summary>
    Private Class WindowInfo_WNPE482

        Public oWindow As AWindow


        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Remains 0 for a Nothing window.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series-only holder, the same as WNPE482.
    ''' </summary>
    Private Class WindowInfo_WNPE483

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copies SeriesID once, after the null guard.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series-only holder.
    ''' </summary>
    Private Class WindowInfo_WNPE480

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' A Nothing window leaves this at 0.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Series-only holder.
    ''' </summary>
    Private Class WindowInfo_WNPE467

        Public oWindow As AWindow


        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Read once at construction.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Series ID plus one flag pair starting True and False.
    ''' </summary>
    Private Class WindowInfo_WNPE471

        Public oWindow As AWindow


        Public iSeriesID As Integer

        Public CFNotSet_AcI823Cr As Boolean = True '08-Dec-2022 TFS 13714'13327
        Public CF_AcI823Cr As Boolean '08-Dec-2022 TFS 13714'13327

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' The flags are unaffected, and only the series ID is captured.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID plus one flag pair, laid out like WNPE471.
    ''' </summary>
    Private Class WindowInfo_WNPE470

        Public oWindow As AWindow


        Public iSeriesID As Integer

        Public CFNotSet_AcI823Cl As Boolean = True '08-Dec-2022 TFS 13714'13327
        Public CF_AcI823Cl As Boolean '08-Dec-2022 TFS 13714'13327


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Skipped for a Nothing window, which leaves 0.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID plus one flag pair, with the pair starting True and False.
    ''' </summary>
    Private Class WindowInfo_WNPE473

        Public oWindow As AWindow


        Public iSeriesID As Integer

        Public CFNotSet_StockPartEndsWith286PPSF As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_StockPartEndsWith286PPSF As Boolean '15-Apr-2023 TFS # 14972

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copies the series ID only.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Series ID plus one flag pair, laid out like WNPE473.
    ''' </summary>
    Private Class WindowInfo_WNPE472

        Public oWindow As AWindow


        Public iSeriesID As Integer

        Public CFNotSet_StockPartEndsWith285PSF As Boolean = True '15-Apr-2023 TFS # 14972
        Public CF_StockPartEndsWith285PSF As Boolean '15-Apr-2023 TFS # 14972

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Runs only when a window is present.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class


    ''' <summary>
    ''' Series ID plus one flag pair, with the same defaults as the other pairs.
    ''' </summary>
    Private Class WindowInfo_WNPE476

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public CFNotSet_StockPartSartsWith285R As Boolean = True
        Public CF_StockPartSartsWith285R As Boolean

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' The only assignment made after construction begins.
            iSeriesID = oWindow.SeriesID
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID, the product type, and two answers from the "Unit Type" group.
    ''' </summary>
    Private Class WindowInfo_WNPE453

        Public oWindow As AWindow

        Public iSeriesID As Integer
        ''' <summary>
        ''' Holds the type's default value until InitOtherFields copies the window's ProductType,
        ''' and keeps that default for a Nothing window.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_UnitType As Question
        Public QV2_UnitType_UnitTypeAnswer As String
        Public Q3_UnitType_OperatingPanelExteriorView As Question
        Public QV3_UnitType_OperatingPanelExteriorViewAnswer As String

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType

        End Sub

        ''' <summary>
        ''' Both questions come from one group, and each one falls back to the parent on its own.
        ''' Example: if the local group has "Unit Type" but not "Operating Panel (Exterior View)",
        ''' only the second question is searched through the parent, and both answers are then
        ''' stored.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_UnitType = Group1_UnitType.Questions("Unit Type")
                Q3_UnitType_OperatingPanelExteriorView = Group1_UnitType.Questions("Operating Panel (Exterior View)")
            End If

            If oWindow.ParentWindow IsNot Nothing Then
                ' Shared by both FindQuestion calls and never read afterward, so reusing it has no
                ' effect on the questions.
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", parentGroup, Q2_UnitType_UnitType)
                End If

                ' Independent of the check above, so one question can come from the window and the
                ' other from the parent.
                If Q3_UnitType_OperatingPanelExteriorView Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Operating Panel (Exterior View)", parentGroup, Q3_UnitType_OperatingPanelExteriorView)
                End If
            End If

            ' Each answer is guarded separately, so a missing first question does not stop the
            ' second answer being stored.
            If Q2_UnitType_UnitType IsNot Nothing Then
                QV2_UnitType_UnitTypeAnswer = Q2_UnitType_UnitType.CurrentAnswerBackendName
            End If
            If Q3_UnitType_OperatingPanelExteriorView IsNot Nothing Then
                QV3_UnitType_OperatingPanelExteriorViewAnswer = Q3_UnitType_OperatingPanelExteriorView.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Product type and series ID are copied before the questions, although neither Init
            ' method uses the other's fields.
            InitOtherFields()
            InitQuestions1()
        End Sub
    End Class


    ''' <summary>
    ''' Series-only holder.
    ''' </summary>
    Private Class WindowInfo_WNPE447

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Stays 0 when no window is given.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures the series ID, Frame/Sill Type, and Unit Type/Unit Type, one question per Init
    ''' method.
    ''' </summary>
    Private Class WindowInfo_WNPE457

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID

        End Sub

        ''' <summary>
        ''' Fills only the Frame fields, local group first and then parent.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_Frame_SillType Is Nothing Then
                    ' Reached only when the window itself did not yield "Sill Type".
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", parentGroup, Q2_Frame_SillType)
                End If

            End If
            If Q2_Frame_SillType IsNot Nothing Then
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Fills only the Unit Type fields by the same local-then-parent search, independently of
        ''' InitQuestions1.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q4_UnitType_UnitType Is Nothing Then
                    ' Searches the parent with the same names used locally.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", parentGroup, Q4_UnitType_UnitType)
                End If

            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' The three Init calls touch disjoint fields, so any order gives the same result once
            ' oWindow is set.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookups as WNPE457.
    ''' </summary>
    Private Class WindowInfo_WNPE459

        Public oWindow As AWindow

        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            ' A Nothing group skips straight to the parent search.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", parentGroup, Q2_Frame_SillType)
                End If

            End If
            If Q2_Frame_SillType IsNot Nothing Then
                ' Stored only when a question was resolved, otherwise the field stays Nothing.
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        ''' <summary>
        ''' Unit Type lookup, separate from the Frame lookup so one can succeed while the other does
        ''' not.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q4_UnitType_UnitType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", parentGroup, Q4_UnitType_UnitType)
                End If

            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                ' The answer is copied once, at construction.
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' Must precede the Init calls, which all test oWindow first.
            Me.oWindow = oWindow

            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Same fields and lookups as WNPE457 and WNPE459.
    ''' </summary>
    Private Class WindowInfo_WNPE458

        Public oWindow As AWindow


        Public iSeriesID As Integer

        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_SillType As Question
        Public QV2_Frame_SillTypeAnswer As String

        Public Group3_UnitType As QuestionGroup
        Public Q4_UnitType_UnitType As Question
        Public QV4_UnitType_UnitTypeAnswer As String


        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                ' Runs only when the Frame group exists on the window itself.
                Q2_Frame_SillType = Group1_Frame.Questions("Sill Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_Frame_SillType Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Sill Type", parentGroup, Q2_Frame_SillType)
                End If

            End If
            If Q2_Frame_SillType IsNot Nothing Then
                ' Left unassigned when no Sill Type question was found anywhere.
                QV2_Frame_SillTypeAnswer = Q2_Frame_SillType.CurrentAnswerBackendName
            End If

        End Sub

        <JitInPKCaching()>
        Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub

            Group3_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group3_UnitType IsNot Nothing Then
                Q4_UnitType_UnitType = Group3_UnitType.Questions("Unit Type")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q4_UnitType_UnitType Is Nothing Then
                    ' The parent is consulted only if the local Unit Type group gave nothing.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Unit Type", parentGroup, Q4_UnitType_UnitType)
                End If

            End If
            If Q4_UnitType_UnitType IsNot Nothing Then
                QV4_UnitType_UnitTypeAnswer = Q4_UnitType_UnitType.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            ' Series first, then Frame, then Unit Type, and each step stands alone.
            InitOtherFields()
            InitQuestions1()
            InitQuestions2()
        End Sub
    End Class

    ''' <summary>
    ''' Series-only holder.
    ''' </summary>
    Private Class WindowInfo_WNPE466

        Public oWindow As AWindow

        Public iSeriesID As Integer

        <JitInPKCaching()>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            ' Copied after the null check.
            iSeriesID = oWindow.SeriesID

        End Sub

        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitOtherFields()
        End Sub
    End Class

    ''' <summary>
    ''' Captures only the Garden/Door Model answer, with no series ID.
    ''' </summary>
    Private Class WindowInfo_WNPE462

        Public oWindow As AWindow

        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String

        ''' <summary>
        ''' Local Garden group first, parent second. Example: a window without a parent and without
        ''' the question ends with the answer field Nothing.
        ''' </summary>
        <JitInPKCaching()>
        Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub

            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Group1_Garden IsNot Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_Garden_DoorModel Is Nothing Then
                    ' Reached only when the local lookup left the question Nothing and a parent
                    ' exists.
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", parentGroup, Q2_Garden_DoorModel)
                End If

            End If
            If Q2_Garden_DoorModel IsNot Nothing Then
                ' Keeps the backend name of whichever question was resolved.
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If

        End Sub


        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow

            InitQuestions1()

        End Sub
    End Class


    ''' <summary>
    ''' Identical in fields and lookup to WNPE462, with a separate instance state.
    ''' </summary>
    Private Class WindowInfo_WNPE463

        Public oWindow As AWindow

        Public Group1_Garden As QuestionGroup
        Public Q2_Garden_DoorModel As Question
        Public QV2_Garden_DoorModelAnswer As String


        <JitInPKCaching()>
        Private Sub InitQuestions1()
            ' A Nothing window leaves the group, question and answer all Nothing.
            If oWindow Is Nothing Then Exit Sub

            Group1_Garden = oWindow.QuestionGroups("Garden")
            If Group1_Garden IsNot Nothing Then
                Q2_Garden_DoorModel = Group1_Garden.Questions("Door Model")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim parentGroup As QuestionGroup = Nothing

                If Q2_Garden_DoorModel Is Nothing Then
                    ' Uses the same group and question names as the local lookup.
                    oWindow.ParentWindow.FindQuestion("Garden", "Door Model", parentGroup, Q2_Garden_DoorModel)
                End If

            End If
            If Q2_Garden_DoorModel IsNot Nothing Then
                ' Assigned only when a question was found.
                QV2_Garden_DoorModelAnswer = Q2_Garden_DoorModel.CurrentAnswerBackendName
            End If


        End Sub


        <JitInPKCaching()>
        Public Sub New(ByVal oWindow As AWindow)
            ' The window is stored before the lookup so that InitQuestions1 passes its guard.
            Me.oWindow = oWindow
            InitQuestions1()

        End Sub
    End Class


End Class
