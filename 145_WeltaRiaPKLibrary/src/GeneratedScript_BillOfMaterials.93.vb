Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia
Imports WeltaRia.DataServices
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Decides whether PartID stays in the bill of materials for one assembly of a series-509 unit.
    ''' Returns True to keep it and False to hide it. Every rule below runs in turn with no early
    ''' exit, so one part can get several Hide log entries, one per rule that matched.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case509(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim rc As Boolean
        ' The default is to keep the part. Rules here and in the nested calls only ever set rc to
        ' False, so once one rule hides a part, no later rule brings it back.
        rc = True
        ' Reads the answers once, and every rule and nested call shares this instance. The answers
        ' are compared as literal text, so a renamed answer label quietly stops matching. An unset
        ' or empty answer matches none of the listed texts.
        Dim winProps As New WindowInfo_WNPE509(SourceWindow)

        '1) Going to the stile gusset detail, upon branching, the rest of the door... (Assembly: {Door, Left X Is Longer; Door, Left Y Is Longer; Door, Right X Is Longer, Door, Right Y Is Longer; Door, Bottom Left X Is Longer, Door, Bottom Right X Is Longer; Door, Top Left Y Is Longer; Door, Top Right Y Is Longer; Pocket Door; Bypass; Overhead Telescopic; Z-Bar; Van Door; Revolving; Hinged Bypass; Door, Bottom Frameless X Is Longer; Door, Top Frameless Y Is Longer})
        If (Not (winProps.QV2_Hardware_KeyedOptionAnswer = "With Keylock")) Then
            ' This fires for every assembly whenever the keyed option is anything other than "With
            ' Keylock", including an unanswered option.
            rc = False
            ' The first number is the rule's log ID. Each rule has its own ID, so the history
            ' shows which rule hid the part.
            AddHistoryLogEntryFilterRule(69657, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '2) Stile gusset detail connector for 90 degree...Series 1,3,4 (Assembly: {Door, Left X Is Longer; Door, Left Y Is Longer; Door, Right X Is Longer, Door, Right Y Is Longer; Door, Bottom Left X Is Longer, Door, Bottom Right X Is Longer; Door, Top Left Y Is Longer; Door, Top Right Y Is Longer; Pocket Door; Bypass; Overhead Telescopic; Z-Bar; Van Door; Revolving; Hinged Bypass; Door, Bottom Frameless X Is Longer; Door, Top Frameless Y Is Longer})
        If ((Not (winProps.iSeriesID = 5)) _
                AndAlso Not (winProps.iSeriesID = 6) _
                AndAlso Not (winProps.iSeriesID = 21) _
                AndAlso (winProps.QV3_Hardware_LockTypeAnswer = "Mortise One Point")) _
            OrElse ((Not (winProps.iSeriesID = 5)) _
                AndAlso Not (winProps.iSeriesID = 6) _
                AndAlso Not (winProps.iSeriesID = 21) _
                AndAlso (winProps.QV3_Hardware_LockTypeAnswer = "Mortise Two Point")) Then
            ' Both branches differ only in the lock text. In effect, a series other than 5, 6 or
            ' 21 with either mortise lock hides the part, whatever the assembly.
            rc = False
            AddHistoryLogEntryFilterRule(69658, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '3) Going to the lock sizes in the center panel, overriding the sizes of... (Assembly: {Center Panel Op Ext View Left; Center Panel Op Ext View Right})
        If ((AssemblyID = 132) _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")) _
            OrElse ((AssemblyID = 171) _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")) Then
            ' Assemblies 132 and 171 are kept only for the two center-panel-operating layouts. Any
            ' other layout, an unanswered one included, hides them.
            rc = False
            AddHistoryLogEntryFilterRule(69666, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '4) Logic that ensures all 3 Lite Screen Panels are the same size... (Assembly: {Screen Panel Center; Screen Panel Right; Screen Panel Left})
        If AssemblyID = 173 _
            OrElse AssemblyID = 175 Then
            ' Assemblies 173 and 175 are hidden here for every answer, with no condition besides
            ' the assembly ID.
            rc = False
            AddHistoryLogEntryFilterRule(84836, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '5) 95  All Left operating panel showing the left operating v framemember spacing 
        '(U6)(V4.5) (Ext U3.75)...USER ANSWER DEFAULTING ON THE UNIT WINDOW FOR... (Assembly: {Op Panel, Left; Op Panel, Left, 3Lite; Op Panel, Both, Left and Right; Screen Panel, Left; Screen Panel Left with Option Panel, Left and Blank Panel; Screen Panel Left with Option Panel, Right and Blank Panel; Screen Panel Left with Option Panel, Left and Right; Screen Panel Left with Two Op Panels, Left and Right; Screen Only, Left; Panel, Left: No Hardware; Panel, Left & Right: No Hardware, All PLO-PL Configurations; Screen Only, Left: No Hardware})
        If ((AssemblyID = 130) _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Screen (Exterior View)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating No Screen") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) _
            OrElse ((AssemblyID = 169) _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Screen (Exterior View)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating No Screen") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) Then
            ' Assemblies 130 and 169 are kept only for the six listed layouts. Both "Left & Right"
            ' layouts count, so units with two operating panels keep the left-side parts too.
            rc = False
            AddHistoryLogEntryFilterRule(69667, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '6) 105  All right operating panel showing the right operating v framemember spacing 
        '(U6)(V4.5) (Ext U3.75)...USER ANSWER DEFAULTING ON THE UNIT WINDOW FOR... (Assembly: {Op Panel, Right; Op Panel, Right, 3Lite; Op Panel, Both, Left and Right; Screen Panel, Right; Screen Panel Right with Option Panel, Left and Blank Panel; Screen Panel Right with Option Panel, Right and Blank Panel; Screen Panel Right with Option Panel, Left and Right; Screen Panel Right with Two Op Panels, Left and Right; Screen Only, Right; Panel, Right: No Hardware; Panel, Left & Right: No Hardware, All PLO-PL Configurations; Screen Only, Right: No Hardware})
        If ((AssemblyID = 131) _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Screen (Exterior View)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating No Screen") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) _
            OrElse ((AssemblyID = 170) _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Screen (Exterior View)") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating No Screen") _
                AndAlso Not (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) Then
            ' This mirrors the left rule for assemblies 131 and 170. The two "Left & Right"
            ' layouts keep these right-side parts as well.
            rc = False
            AddHistoryLogEntryFilterRule(69668, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '7) The lift & slide handle can be provided as a surcharged option on all ... (Assembly: {Door, Left X Is Longer; Door, Left Y Is Longer; Door, Right X Is Longer, Door, Right Y Is Longer; Door, Bottom Left X Is Longer, Door, Bottom Right X Is Longer; Door, Top Left Y Is Longer; Door, Top Right Y Is Longer; Pocket Door; Bypass; Overhead Telescopic; Z-Bar; Van Door; Revolving; Hinged Bypass; Door, Bottom Frameless X Is Longer; Door, Top Frameless Y Is Longer})
        If (winProps.QV3_Hardware_LockTypeAnswer = "Lift & Slide Handle") Then
            ' With a lift and slide handle, the part is hidden in every assembly, regardless of
            ' series or layout.
            rc = False
            AddHistoryLogEntryFilterRule(80345, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        ' The base-rail rules apply only to series 18 and 1. They receive the rc built so far, so
        ' they can only add hides on top of the rules above.
        If (winProps.iSeriesID = 18) _
            OrElse (winProps.iSeriesID = 1) Then
            rc = CSAssemblyPartFiltering_Case509_R87084(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        ' A False value here means at least one rule above, or in the nested calls, logged a Hide
        ' for this part.
        Return rc

    End Function

    ''' <summary>
    ''' This dispatches on the base-rail type. The three checks are separate Ifs, each applied to
    ''' the current rc, so this function cannot undo a hide made before it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case509_R87084(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE509) As Boolean

        '1) 1.5 Basemetal varies... This rule applies to those sill series who su... (Assembly: {Door, Left X Is Longer; Door, Left Y Is Longer; Door, Right X Is Longer, Door, Right Y Is Longer; Door, Bottom Left X Is Longer, Door, Bottom Right X Is Longer; Door, Top Left Y Is Longer; Door, Top Right Y Is Longer; Pocket Door; Bypass; Overhead Telescopic; Z-Bar; Van Door; Revolving; Hinged Bypass; Door, Bottom Frameless X Is Longer; Door, Top Frameless Y Is Longer})
        If (winProps.iBasePType = ProductTypes.BB509_Bottom_Rail) Then
            ' A bottom rail leads to the operating-panel screen-side checks.
            rc = CSAssemblyPartFiltering_Case509_R87087(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        '2) 1.5 Basemetal varies... This rule applies to those jamb series ...
        If (winProps.iBasePType = ProductTypes.BB509_Bottom_Rail_End) Then
            ' A bottom rail end leads to the check for units with left and right operating panels.
            rc = CSAssemblyPartFiltering_Case509_R87090(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        '3) The dart style sill windlock extrusion 1816 is the final design enhan... (Assembly: {Door, Left X Is Longer; Door, Left Y Is Longer; Door, Right X Is Longer, Door, Right Y Is Longer; Door, Bottom Left X Is Longer, Door, Bottom Right X Is Longer; Door, Top Left Y Is Longer; Door, Top Right Y Is Longer; Pocket Door; Bypass; Overhead Telescopic; Z-Bar; Van Door; Revolving; Hinged Bypass; Door, Bottom Frameless X Is Longer; Door, Top Frameless Y Is Longer})
        If (winProps.iBasePType = ProductTypes.BB509_Dart_Rail) Then
            ' A dart rail hides everything except assemblies 172 and 174.
            rc = CSAssemblyPartFiltering_Case509_R87091(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' This routes by assembly. Left operating panels (130 and 169) go to the left-screen check,
    ''' and right operating panels (131 and 170) go to the right-screen check. Other assemblies pass
    ''' through unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case509_R87087(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE509) As Boolean

        '1) 1.5 Basemetal varies... This rule applies to those sill series who su... (Assembly: {Op Panel, Left; Op Panel, Left, 3Lite; Op Panel, Right; Op Panel, Right, 3Lite})
        If (AssemblyID = 130) _
            OrElse (AssemblyID = 169) Then
            rc = CSAssemblyPartFiltering_Case509_R87088(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        '2) 1.5 Basemetal varies... This rule applies to those sill series who su... (Assembly: {Op Panel, Right; Op Panel, Right, 3Lite; Op Panel, Left; Op Panel, Left, 3Lite})
        If (AssemblyID = 131) _
            OrElse (AssemblyID = 170) Then
            rc = CSAssemblyPartFiltering_Case509_R87089(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' This applies to the left operating panel assemblies. The part is hidden when any one of the
    ''' three screen answers says "Left".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case509_R87088(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE509) As Boolean

        '1) Since the screen panel is only using the option panel due to the lim... (Assembly: {Screen Panel, Right; Screen Panel Left with Option Panel, Left and Blank Panel; Screen Panel Left with Option Panel, Left and Right; Screen Panel Left with Two Op Panels, Left and Right; Screen Panel Right with Option Panel, Left and Blank Panel; Screen Panel Right with Option Panel, Left and Right; Screen Panel Right with Two Op Panels, Left and Right} AND {Op Panel, Left; Op Panel, Left, 3Lite})
        If (winProps.QV7_Screen_ScreenSideAnswer = "Left") _
            OrElse (winProps.QV8_Screen_LumaPanelSetupAnswer = "Left") _
            OrElse (winProps.QV9_Screen_2Plus2PanelSetupAnswer = "Left") _
        Then
            ' The three answers are joined with OrElse, so a single "Left" is enough to hide the
            ' part, even when the other two say "Right" or are blank.
            rc = False
            AddHistoryLogEntryFilterRule(87083, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' This is the right-hand counterpart of the left check. It applies to assemblies 131 and 170
    ''' and hides the part when any screen answer says "Right".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case509_R87089(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE509) As Boolean

        '1) Since the screen panel is only using the option panel due to the lim... (Assembly: {Screen Panel, Left; Screen Panel Left with Option Panel, Right and Blank Panel; Screen Panel Left with Option Panel, Left and Right; Screen Panel Left with Two Op Panels, Left and Right; Screen Panel Right with Option Panel, Right and Blank Panel; Screen Panel Right with Option Panel, Left and Right; Screen Panel Right with Two Op Panels, Left and Right} AND {Op Panel, Right; Op Panel, Right, 3Lite})
        If (winProps.QV7_Screen_ScreenSideAnswer = "Right") _
            OrElse (winProps.QV8_Screen_LumaPanelSetupAnswer = "Right") _
            OrElse (winProps.QV9_Screen_2Plus2PanelSetupAnswer = "Right") _
        Then
            rc = False
            AddHistoryLogEntryFilterRule(87085, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' When the layout is exactly "Left &amp; Right Operating Panels", every assembly except 130
    ''' and 169 is hidden, and that includes the right panels 131 and 170. The "(2LITE)" variant
    ''' does not match.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case509_R87090(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE509) As Boolean

        '1) Since the primary screen is in the middle between the ops.  When runn... (Assembly: {Op Panel, Left; Op Panel, Left, 3Lite; Op Panel, Right; Op Panel, Right, 3Lite; Op Panel, Both, Left and Right})
        If (Not (AssemblyID = 130)) _
            AndAlso Not (AssemblyID = 169) _
            AndAlso (winProps.QV5_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") Then
            ' With any other layout, this function leaves rc as it came in.
            rc = False
            AddHistoryLogEntryFilterRule(87086, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' On a dart rail, only assemblies 172 and 174 keep the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case509_R87091(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE509) As Boolean

        '1) The raised bead on the 509 base rail is integral with the extrusion (I... (Assembly: {Sill, Dart; Sill, Dart; Jamb, Dart; Jamb, Dart})
        If (Not (AssemblyID = 172)) _
            AndAlso Not (AssemblyID = 174) Then
            ' This holds for every answer, so on a dart rail in series 18 or 1, parts in every
            ' other assembly are hidden.
            rc = False
            AddHistoryLogEntryFilterRule(87092, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        Return rc

    End Function


    ''' <summary>
    ''' This is the same idea for series 510, but it uses QV2 for the lock type and QV4 for the
    ''' layout instead of QV3 and QV5. There are no series or base-rail sub-rules. rc starts True,
    ''' and the rules only clear it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case510(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim rc As Boolean
        rc = True
        Dim winProps As New WindowInfo_WNPE510(SourceWindow)

        '1) Going to the lock sizes in the door overriding the sizes of the door... (Assembly: {Door, Left X Is Longer; Door, Left Y Is Longer; Door, Right X Is Longer, Door, Right Y Is Longer; Door, Bottom Left X Is Longer, Door, Bottom Right X Is Longer; Door, Top Left Y Is Longer; Door, Top Right Y Is Longer; Pocket Door; Bypass; Overhead Telescopic; Z-Bar; Van Door; Revolving; Hinged Bypass; Door, Bottom Frameless X Is Longer; Door, Top Frameless Y Is Longer})
        If (Not (winProps.QV2_Hardware_LockTypeAnswer = "Mortise One Point")) _
            AndAlso Not (winProps.QV2_Hardware_LockTypeAnswer = "Mortise Two Point") Then
            ' The part is kept only with a mortise one-point or two-point lock, for all series and
            ' assemblies. Any other lock, or no answer, hides it.
            rc = False
            AddHistoryLogEntryFilterRule(69659, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '2) Going to the lock sizes in the center panel, overriding the sizes of... (Assembly: {Center Panel Op Ext View Left; Center Panel Op Ext View Right})
        If ((AssemblyID = 132) _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")) _
            OrElse ((AssemblyID = 171) _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")) _
            OrElse (AssemblyID = 173) _
            OrElse (AssemblyID = 175) Then
            ' Assemblies 132 and 171 need a center-panel-operating layout. Assemblies 173 and 175
            ' are always hidden. Both cases log under a single ID.
            rc = False
            AddHistoryLogEntryFilterRule(69669, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '3) 95  All Left operating panel showing the left operating v framemember spacing (U6)(V4.5) (Ext U3.75)...USER ANSWER DEFAULTING ON THE UNIT WINDOW FOR... (Assembly: {Op Panel, Left; Op Panel, Left, 3Lite; Op Panel, Both, Left and Right; Screen Panel, Left; Screen Panel Left with Option Panel, Left and Blank Panel; Screen Panel Left with Option Panel, Right and Blank Panel; Screen Panel Left with Option Panel, Left and Right; Screen Only, Left; Panel, Left: No Hardware; Panel, Left & Right: No Hardware, All PLO-PL Configurations; Screen Only, Left: No Hardware})
        If ((AssemblyID = 130) _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Screen (Exterior View)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating No Screen") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) _
            OrElse ((AssemblyID = 169) _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Screen (Exterior View)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating No Screen") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) Then
            ' This uses the same six kept layouts as the 509 left rule, here read from QV4.
            rc = False
            AddHistoryLogEntryFilterRule(69670, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        '4) 105  All right operating panel showing the right operating v framemem... (Assembly: {Op Panel, Right; Op Panel, Right, 3Lite; Op Panel, Both, Left and Right; Screen Panel, Right; Screen Panel Right with Option Panel, Left and Blank Panel; Screen Panel Right with Option Panel, Right and Blank Panel; Screen Panel Right with Option Panel, Left and Right; Screen Panel Right with Two Op Panels, Left and Right; Screen Only, Right; Panel, Right: No Hardware; Panel, Left & Right: No Hardware, All PLO-PL Configurations; Screen Only, Right: No Hardware})
        If ((AssemblyID = 131) _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Screen (Exterior View)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating No Screen") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) _
            OrElse ((AssemblyID = 170) _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Screen (Exterior View)") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating No Screen") _
                AndAlso Not (winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) Then
            ' This uses the same six kept layouts as the 509 right rule, here read from QV4.
            rc = False
            AddHistoryLogEntryFilterRule(69671, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Hide, BomHistoryTargets.part)
        End If

        ' False means at least one of the four rules above logged a Hide.
        Return rc

    End Function

End Class
