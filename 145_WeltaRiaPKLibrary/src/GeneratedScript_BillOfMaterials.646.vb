' Defines small private holder classes inside the bill-of-materials script class. Each holder
' takes one AWindow and copies selected facts about it into public fields when it is constructed.
' Depending on the class, the constructor first runs InitOtherFields, which reads series ID,
' product type, base product type or product configuration. It then runs one or two InitQuestions
' methods, which find a named question in a named group, falling back to the parent window, and
' keep its current backend answer name. The holders share no state, and a Nothing window leaves
' every field at its declared default; Option Strict Off allows implicit narrowing conversions and
' late binding throughout.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
	Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


    ''' <summary>
    ''' Holds one window plus its BaseProductType as text, read once at construction, so sBasePType
    ''' does not follow later changes to the window.
    ''' </summary>
    Private Class WindowInfo_WNAIE813

        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            ' The constructor accepts Nothing, and without this exit the property read on the next
            ' line would throw a NullReferenceException; returning early leaves sBasePType at
            ' Nothing.
            If oWindow Is Nothing Then Exit Sub
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub


        ''' <summary>
        ''' The window must be stored before InitOtherFields runs, because that method reads the
        ''' oWindow field rather than the constructor argument; swapping the two lines would leave
        ''' every derived field unset.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Same shape as WindowInfo_WNAIE813: the window and its base product type as text, taken once,
    ''' with the same Nothing guard.
    ''' </summary>
    Private Class WindowInfo_WNAIE811

        Public oWindow As WeltaRia.AWindow
        Public sBasePType As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Captures the series ID and the product type, the latter both as the typed value in iPType
    ''' and as text in sPType.
    ''' </summary>
    Private Class WindowInfo_WNAIE519

        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        ''' <summary>
        ''' With a Nothing window InitOtherFields exits early, so iPType keeps this explicit value 0
        ''' of ProductTypes and iSeriesID keeps 0.
        ''' </summary>
        Public iPType As WeltaRia.ProductTypes = CType(0, WeltaRia.ProductTypes)
        Public sPType As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            ' sPType comes from a second read of ProductType rather than from iPType, so the two
            ' agree only as long as the property returns the same value on both reads.
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Besides the product type text, carries three flag pairs, one each for A11I517C2, A11I517C3
    ''' and A11I517C4.
    ''' </summary>
    Private Class WindowInfo_WNAIE520

        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        ''' <summary>
        ''' Each CFNotSet_ flag starts True and its CF_ partner starts False, so a CF_ value that
        ''' was assigned can be told apart from one still at its default, provided whoever assigns
        ''' CF_ also clears the matching NotSet flag.
        ''' </summary>
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Same as WindowInfo_WNAIE520 without the C2 pair: only the A11I517C3 and A11I517C4 flag pairs
    ''' are kept next to the product type text.
    ''' </summary>
    Private Class WindowInfo_WNAIE521

        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Keeps only the A11I517C4 flag pair, alongside the product type text.
    ''' </summary>
    Private Class WindowInfo_WNAIE522

        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Combines the series ID and product type fields of WindowInfo_WNAIE519 with the Unit Type /
    ''' Direct Set Sidelite Options question and its current answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE619

        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = CType(0, WeltaRia.ProductTypes)
        Public sPType As String
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_DirectSetSideliteOptions As WeltaRia.Question
        Public QV2_UnitType_DirectSetSideliteOptionsAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            sPType = oWindow.ProductType.ToString()
        End Sub


        ''' <summary>
        ''' Resolves the question in two steps, first the window's own Unit Type group and then the
        ''' parent window, and copies the answer's backend name. For example, if the own group lacks
        ''' the question and the parent's FindQuestion places it in Q2, QV2 holds the parent's
        ''' answer; with no parent and no local question, Q2 and QV2 both stay Nothing.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            ' The code allows the group to come back as Nothing; skipping the Questions read in
            ' that case avoids a NullReferenceException and leaves Q2 Nothing, so the parent
            ' fallback below still runs.
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_DirectSetSideliteOptions = Group1_UnitType.Questions("Direct Set Sidelite Options")
            End If
            ' The parent is consulted only when the window has one and the local lookup failed,
            ' whether the whole group or only the question was missing.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                    ' The field itself is passed as the last argument, and the check below reads
                    ' it again, so whatever question the parent lookup leaves there is the one
                    ' whose answer is copied.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Direct Set Sidelite Options", Nothing, Q2_UnitType_DirectSetSideliteOptions)
                End If
            End If
            If Not Q2_UnitType_DirectSetSideliteOptions Is Nothing Then
                ' CurrentAnswerBackendName is read once, so QV2 is a snapshot that does not follow
                ' later answer changes, while Q2 keeps its reference to the question object.
                QV2_UnitType_DirectSetSideliteOptionsAnswer = Q2_UnitType_DirectSetSideliteOptions.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Other fields are read before questions. Neither Init method uses the other's results,
        ''' but both need oWindow assigned first.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Only the product type text is captured; sPType stays Nothing for a Nothing window.
    ''' </summary>
    Private Class WindowInfo_WNAIE621

        Public oWindow As WeltaRia.AWindow
        Public sPType As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Same fields and reads as WindowInfo_WNAIE519: series ID plus product type as both typed
    ''' value and text.
    ''' </summary>
    Private Class WindowInfo_WNAIE456

        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = CType(0, WeltaRia.ProductTypes)
        Public sPType As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Mirrors WindowInfo_WNAIE520: product type text and the A11I517C2, C3 and C4 flag pairs, all
    ''' flags at their declared defaults after construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE457

        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        Public CFNotSet_A11I517C2 As Boolean = True
        Public CF_A11I517C2 As Boolean
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Mirrors WindowInfo_WNAIE521, with only the A11I517C3 and C4 flag pairs.
    ''' </summary>
    Private Class WindowInfo_WNAIE458

        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Mirrors WindowInfo_WNAIE522, with only the A11I517C4 flag pair.
    ''' </summary>
    Private Class WindowInfo_WNAIE459

        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
        End Sub

    End Class

    ''' <summary>
    ''' Has no InitOtherFields. It only resolves the Hardware / Peep Site question, locally or
    ''' through the parent window, and keeps its backend answer name.
    ''' </summary>
    Private Class WindowInfo_WNAIE213

        Public oWindow As WeltaRia.AWindow
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_PeepSite As WeltaRia.Question
        Public QV2_Hardware_PeepSiteAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_PeepSite = Group1_Hardware.Questions("Peep Site")
            End If
            ' ParentWindow is checked after the local lookup, so when the window has its own Peep
            ' Site question, that one wins over any question the parent holds.
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Hardware_PeepSite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", Nothing, Q2_Hardware_PeepSite)
                End If
            End If
            If Not Q2_Hardware_PeepSite Is Nothing Then
                QV2_Hardware_PeepSiteAnswer = Q2_Hardware_PeepSite.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Only InitQuestions1 runs, and it needs the oWindow field set first.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Joins the series ID and product type fields of WindowInfo_WNAIE519 with base product type
    ''' text, an IsThisASliderDoor flag pair and the same Peep Site lookup as WindowInfo_WNAIE213.
    ''' </summary>
    Private Class WindowInfo_WNAIE212

        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = CType(0, WeltaRia.ProductTypes)
        Public sPType As String
        Public sBasePType As String
        ''' <summary>
        ''' Starts as not set (True) with CF_IsThisASliderDoor at False; construction leaves both
        ''' unchanged.
        ''' </summary>
        Public CFNotSet_IsThisASliderDoor As Boolean = True
        Public CF_IsThisASliderDoor As Boolean
        Public Group1_Hardware As WeltaRia.QuestionGroup
        Public Q2_Hardware_PeepSite As WeltaRia.Question
        Public QV2_Hardware_PeepSiteAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            sPType = oWindow.ProductType.ToString()
            ' Base product type is kept only as text here, while product type is kept both typed
            ' and as text.
            sBasePType = oWindow.BaseProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Hardware = oWindow.QuestionGroups("Hardware")
            If Not Group1_Hardware Is Nothing Then
                Q2_Hardware_PeepSite = Group1_Hardware.Questions("Peep Site")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Hardware_PeepSite Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Hardware", "Peep Site", Nothing, Q2_Hardware_PeepSite)
                End If
            End If
            If Not Q2_Hardware_PeepSite Is Nothing Then
                QV2_Hardware_PeepSiteAnswer = Q2_Hardware_PeepSite.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Reads the typed product type and the Frame / Transom Frame Material answer; no text form of
    ''' the product type is kept.
    ''' </summary>
    Private Class WindowInfo_WNAIE645

        Public oWindow As WeltaRia.AWindow
        Public iPType As WeltaRia.ProductTypes = CType(0, WeltaRia.ProductTypes)
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As WeltaRia.Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            ' Group and question names are literal strings, repeated in the parent fallback below,
            ' so a rename must change both places or the two lookups will disagree.
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", Nothing, Q2_Frame_TransomFrameMaterial)
                End If
            End If
            If Not Q2_Frame_TransomFrameMaterial Is Nothing Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Holds ten flag pairs and two question answers, Unit Type / Swing Orientation and Frame /
    ''' Polyflex Strip, each resolved on its own with its own parent fallback.
    ''' </summary>
    Private Class WindowInfo_WNAIE696

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_AcI439Cmag As Boolean = True
        Public CF_AcI439Cmag As Boolean
        Public CFNotSet_ICAP432 As Boolean = True
        Public CF_ICAP432 As Boolean
        Public CFNotSet_AcI493Cmag As Boolean = True
        Public CF_AcI493Cmag As Boolean
        Public CFNotSet_AcI494Cmag As Boolean = True
        Public CF_AcI494Cmag As Boolean
        Public CFNotSet_AcI495Cmag As Boolean = True
        Public CF_AcI495Cmag As Boolean
        Public CFNotSet_AcI496Cmag As Boolean = True
        Public CF_AcI496Cmag As Boolean
        Public CFNotSet_AcI493Ccomp As Boolean = True
        Public CF_AcI493Ccomp As Boolean
        Public CFNotSet_AcI494Ccomp As Boolean = True
        Public CF_AcI494Ccomp As Boolean
        Public CFNotSet_AcI495Ccomp As Boolean = True
        Public CF_AcI495Ccomp As Boolean
        Public CFNotSet_AcI496Ccomp As Boolean = True
        Public CF_AcI496Ccomp As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_SwingOrientation As WeltaRia.Question
        Public QV2_UnitType_SwingOrientationAnswer As String
        Public Group3_Frame As WeltaRia.QuestionGroup
        Public Q4_Frame_PolyflexStrip As WeltaRia.Question
        Public QV4_Frame_PolyflexStripAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_SwingOrientation = Group1_UnitType.Questions("Swing Orientation")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_SwingOrientation Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Swing Orientation", Nothing, Q2_UnitType_SwingOrientation)
                End If
            End If
            If Not Q2_UnitType_SwingOrientation Is Nothing Then
                QV2_UnitType_SwingOrientationAnswer = Q2_UnitType_SwingOrientation.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Uses none of the fields set by InitQuestions1, so a missing Frame group affects only Q4
        ''' and QV4, never the Swing Orientation result.
        ''' </summary>
        <JitInPKCachingAttribute()> Private Sub InitQuestions2()
            If oWindow Is Nothing Then Exit Sub
            Group3_Frame = oWindow.QuestionGroups("Frame")
            If Not Group3_Frame Is Nothing Then
                Q4_Frame_PolyflexStrip = Group3_Frame.Questions("Polyflex Strip")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q4_Frame_PolyflexStrip Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Polyflex Strip", Nothing, Q4_Frame_PolyflexStrip)
                End If
            End If
            If Not Q4_Frame_PolyflexStrip Is Nothing Then
                QV4_Frame_PolyflexStripAnswer = Q4_Frame_PolyflexStrip.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' The two lookups do not depend on each other, so either order gives the same fields, and
        ''' each one checks oWindow for Nothing itself.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
            InitQuestions2()
        End Sub

    End Class

    ''' <summary>
    ''' Has no Init methods. The constructor only stores the window, and the ICAP696 flag pair keeps
    ''' its declared defaults of True and False.
    ''' </summary>
    Private Class WindowInfo_WNAIE697

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_ICAP696 As Boolean = True
        Public CF_ICAP696 As Boolean

        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class

    ''' <summary>
    ''' Keeps three flag pairs and the Frame / Interior Frame Material answer; no product type
    ''' fields are read.
    ''' </summary>
    Private Class WindowInfo_WNAIE711

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    ' The parent is asked only when no local Interior Frame Material question was
                    ' found, under the same rule as the other lookups.
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", Nothing, Q2_Frame_InteriorFrameMaterial)
                End If
            End If
            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Matches WindowInfo_WNAIE711 field for field, with the same lookup of Interior Frame
    ''' Material.
    ''' </summary>
    Private Class WindowInfo_WNAIE712

        Public oWindow As WeltaRia.AWindow
        Public CFNotSet_A11I481Cas As Boolean = True
        Public CF_A11I481Cas As Boolean
        Public CFNotSet_A11I482Cas As Boolean = True
        Public CF_A11I482Cas As Boolean
        Public CFNotSet_A11I483Cas As Boolean = True
        Public CF_A11I483Cas As Boolean
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_InteriorFrameMaterial As WeltaRia.Question
        Public QV2_Frame_InteriorFrameMaterialAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Not Group1_Frame Is Nothing Then
                Q2_Frame_InteriorFrameMaterial = Group1_Frame.Questions("Interior Frame Material")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_Frame_InteriorFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Interior Frame Material", Nothing, Q2_Frame_InteriorFrameMaterial)
                End If
            End If
            If Not Q2_Frame_InteriorFrameMaterial Is Nothing Then
                QV2_Frame_InteriorFrameMaterialAnswer = Q2_Frame_InteriorFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Holds the widest set of window facts among these classes: series ID, product type, base
    ''' product type and product configuration as typed values, product type as text, plus the
    ''' A11I706C1 flag pair and the Mulling Construction Method answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE481

        Public oWindow As WeltaRia.AWindow
        Public iSeriesID As Integer
        Public iPType As WeltaRia.ProductTypes = CType(0, WeltaRia.ProductTypes)
        ''' <summary>
        ''' Like iPType, the base type and configuration start at value 0 of their types and keep it
        ''' when the window is Nothing.
        ''' </summary>
        Public iBasePType As WeltaRia.ProductTypes = CType(0, WeltaRia.ProductTypes)
        Public iPConf As WeltaRia.ProductConfigurations = CType(0, WeltaRia.ProductConfigurations)
        Public sPType As String
        Public CFNotSet_A11I706C1 As Boolean = True
        Public CF_A11I706C1 As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            iSeriesID = oWindow.SeriesID
            iPType = oWindow.ProductType
            ' Base type and configuration are stored in typed form only; sPType is the sole text
            ' copy and covers ProductType alone.
            iBasePType = oWindow.BaseProductType
            iPConf = oWindow.ProductConfiguration
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    ' Only a missing local question triggers this call. A local question whose
                    ' answer is Nothing still suppresses the parent lookup, because the test is on
                    ' Q2, not on its answer.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", Nothing, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Product type text, the A11I517C3 and C4 flag pairs, and the Unit Type / Mulling Construction
    ''' Method answer, resolved the same way as in WindowInfo_WNAIE481.
    ''' </summary>
    Private Class WindowInfo_WNAIE482

        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        Public CFNotSet_A11I517C3 As Boolean = True
        Public CF_A11I517C3 As Boolean
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", Nothing, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub


        ''' <summary>
        ''' Product type text is filled before the question lookup, but the lookup does not read it.
        ''' </summary>
        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    ''' <summary>
    ''' Narrows WindowInfo_WNAIE482 to the A11I517C4 flag pair; the Mulling Construction Method
    ''' lookup is identical.
    ''' </summary>
    Private Class WindowInfo_WNAIE483

        Public oWindow As WeltaRia.AWindow
        Public sPType As String
        Public CFNotSet_A11I517C4 As Boolean = True
        Public CF_A11I517C4 As Boolean
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String

        <JitInPKCachingAttribute()> Private Sub InitOtherFields()
            If oWindow Is Nothing Then Exit Sub
            sPType = oWindow.ProductType.ToString()
        End Sub


        <JitInPKCachingAttribute()> Private Sub InitQuestions1()
            If oWindow Is Nothing Then Exit Sub
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If Not oWindow.ParentWindow Is Nothing Then
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", Nothing, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Not Q2_UnitType_MullingConstructionMethod Is Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub


        <JitInPKCachingAttribute()> Public Sub New(ByVal oWindow As WeltaRia.AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub

    End Class

    Partial Private Class WindowInfo_WNAIE738

        ''' <summary>
        ''' Declares the window, the Frame group, the Q2_Frame_PrepforBMBottom question and its
        ''' answer string. This block has no constructor or Init method, so all four fields hold
        ''' Nothing until assigned.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_Frame As WeltaRia.QuestionGroup
        Public Q2_Frame_PrepforBMBottom As WeltaRia.Question
        Public QV2_Frame_PrepforBMBottomAnswer As String
    End Class
End Class
