' Works out glass and transom lead times for a configured Window. The glass routine reads panel
' answers through GetCurrentAnswerBackendName, branches on product type and then on glass family,
' and appends lead-time key strings to the caller's Collection. Entrance products first pass the
' same collection to the transom routine, so transom keys come before glass keys. On patio-style
' and sidelite products, complete-line families may instead get a numeric lead time from
' GetLeadTimeGlassByGlassCode, which then replaces that family's key and becomes the return value.
' Keys are only ever appended, never removed or checked for duplicates.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Collections.ObjectModel
Imports ZALDETIA.[Interface].UserInterface
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowClassLibrary

Partial Public Class Description 'PK230.591         '
    Inherits GeneratedScript_Description 'PK230.591'

#Region " _Grids "
    '_Grids are variables that begin with 'q'. These variables typically hold questions and/or answers.
    'Always refer to _Grids with their appropriate prefix in code. (IE: use qMULLION, not MULLION.) 
    'It's best to declare these at the top of their related form below.
#Region " Constants "
#End Region

#End Region

#Region " LeadTime "
    ''' <summary>
    ''' Returns a positive lead time from GetLeadTimeGlassByGlassCode when one was found and 0
    ''' otherwise, and records every other outcome as keys added to LeadTimeCol. The caller must
    ''' pass a created Collection; it is passed ByRef but only appended to, never replaced. A
    ''' product type outside the three handled groups adds nothing and returns 0.
    ''' </summary>
    Private Function GetLeadTimeGlass(ByVal oW As Window, ByRef LeadTimeCol As Collection) As Integer
        Dim GlassLeadTime As Integer = 0
        ' Only the complete-line family branches of the patio-style and sidelite cases set this.
        ' It stays 0 for entrance doors, so they always return 0.
        Dim value As Integer = 0
        Dim DoorGlassFamily As String = ""
        ' Despite its name, this holds the door panel's Standard Glass Strength answer.
        Dim CoverColor As String
        Dim DoorGlassHeight As Single
        Dim DoorGlassWidth As Single
        Dim GrillePresence As Boolean       'PK20.591
        Dim DoorPanelGlassSize As String           'PK20.591
        Dim DoorPanelGlassMoulding As String        'PK20.591
        Dim DoorPanelGlassStrength As String        'PK20.591
        Dim DoorPanelGlazingType As String      'PK3.591
        Dim SideliteGlassFamily As String = ""
        Dim SideliteGlassHeight As Single
        Dim SideliteGlassWidth As Single
        ' Holds the Direct Set Sidelite Options answer from the unit type grid, not a yes/no
        ' grille flag. Its text picks standard versus non-standard keys below.
        Dim SideliteGrillePresence As String       'PK20.591
        Dim SideliteGlassSize As String           'PK20.591
        Dim SideliteGlassMoulding As String        'PK20.591
        Dim SideliteGlassStrength As String        'PK20.591
        Dim SideliteGlazingType As String      'PK3.591

        ' Answers come back as text and are compared with exact backend names. An answer that
        ' matches no Case falls through silently and adds no key.
        Select Case oW.ProductType
            Case ProductTypes.Entrance
                ' Transom keys are added before any glass key. The transom routine repeats the
                ' entrance check itself.
                GetLeadTimeTransom(oW, LeadTimeCol)                                 'PK20.591 
                DoorGlassFamily = GetCurrentAnswerBackendName(oW, "Door Panel", "Door Glass Family")                'PK3.591
                Select Case DoorGlassFamily
                    ' No Glass adds nothing, and so does any family not listed here.
                    Case "No Glass"
                    Case "Novatech Complete Line Glass"                 'PK3.591
                        LeadTimeCol.Add("DECLiteNovatechNonStandard")   'PK3.591
                    Case "Standard Complete Line"                       'PK3.591
                        CoverColor = GetCurrentAnswerBackendName(oW, "Door Panel", "Standard Glass Strength")               'PK3.591
                        Select Case CoverColor
                            ' A Tempered answer adds ThermoCustomNonTempered and Annealed adds a
                            ' size-dependent key; any other strength adds nothing.
                            Case "Tempered"
                                LeadTimeCol.Add("ThermoCustomNonTempered")
                            Case "Annealed"
                                DoorGlassWidth = GetGlassWidth(oW)
                                DoorGlassHeight = GetGlassHeight(oW)
                                ' Width and height are both compared with the same limit, and
                                ' either one reaching it picks the cover key, with equality
                                ' counting. For example, a width below the limit but a height
                                ' equal to it adds ThermoCustomTemperedCover.
                                If DoorGlassWidth >= NOVATECHGLASSMAXHEIGHT Or DoorGlassHeight >= NOVATECHGLASSMAXHEIGHT Then      'PK3.591    'PK170.591        
                                    LeadTimeCol.Add("ThermoCustomTemperedCover")                                    'PK3.591
                                Else
                                    LeadTimeCol.Add("ThermoCustomTemperedNovatech")
                                End If
                        End Select
                    Case "Verre Complete Line Select"                   'PK3.591
                        LeadTimeCol.Add("DECLiteVerreSelectNonStandard")    'PK3.591
                    Case "Trimlite Complete Line Glass"                 'PK3.591
                        LeadTimeCol.Add("DECLiteTrimliteNonStandard") 'PK20.591
                    Case "Specialty Complete Line Glass"                'PK3.591
                        LeadTimeCol.Add("DECLiteSpecialtyNonStandard")  'PK3.591
                    Case "Vitre-Art Complete Line Glass"                'PK3.591        'PK6.591
                        LeadTimeCol.Add("DECLiteVitreArtNonStandard")   'PK3.591
                End Select
            ' Patio-style door, sidelite set and sandblast products share one branch.
            ' Complete-line families here first ask GetLeadTimeGlassByGlassCode for a direct
            ' number.
            Case ProductTypes.SGD, ProductTypes.SidelitesSet, ProductTypes.SandBlastHead, ProductTypes.SandBlastJamb
                DoorGlassFamily = GetCurrentAnswerBackendName(oW, "Door Panel", "Door Glass Family")
                Select Case DoorGlassFamily
                    Case "No Glass"
                    Case "Novatech Complete Line Glass"
                        ' A nonzero result is kept in value and replaces the family's key; only a
                        ' 0 result adds the standard key. A negative result also skips the key but
                        ' is then dropped by the final check, so the function returns 0.
                        value = GetLeadTimeGlassByGlassCode(oW)                'PK20.591 
                        If value = 0 Then
                            LeadTimeCol.Add("DECLiteNovatechStandard")
                        End If
                    ' All quick-ship families share one preferred-selection key and skip the glass
                    ' code lookup.
                    Case "Novatech Quick Ship Glass", "Standard Quick Ship", "Verre Quick Ship Select", "Specialty Quick Ship Glass", "Trimlite Quick Ship Glass"
                        LeadTimeCol.Add("DECLitePreferedSelection") 'PK20.591
                    Case "Standard Complete Line"
                        ' Grilles count as present only when both the application and pattern
                        ' objects exist and neither display name is None. A missing object means
                        ' no grilles.
                        GrillePresence = False
                        If Not IsNothing(oW.Grilleapp) And Not IsNothing(oW.Grillepattern) Then
                            If Not oW.Grilleapp.DisplayName = "None" And Not oW.Grillepattern.DisplayName = "None" Then
                                GrillePresence = True
                            End If
                        End If
                        DoorPanelGlassSize = GetCurrentAnswerBackendName(oW, "Door Panel", qDOORPANELGLASSSIZE)           'PK20.591
                        DoorPanelGlassMoulding = GetCurrentAnswerBackendName(oW, "Door Panel", "Standard Glazing Method")   'PK20.591
                        DoorPanelGlassStrength = GetCurrentAnswerBackendName(oW, "Door Panel", "Standard Glass Strength")  'PK20.591
                        DoorPanelGlazingType = GetCurrentAnswerBackendName(oW, "Door Panel", "Standard Glazing Type")       'PK3.591
                        ' The vent shortcuts are checked first and exclude every other glass key.
                        ' They match a 22 x 36 without grilles using either Low E/Argon Vent or
                        ' Clear Vent, or a 22 x 48 Clear Vent without grilles. A 22 x 48 Low
                        ' E/Argon Vent falls to the Else, where its method matches neither sealed
                        ' unit and adds nothing.
                        If (DoorPanelGlassSize = "22 x 36" And DoorPanelGlassMoulding = "Low E/Argon Vent" And GrillePresence = False) Or _
                            (DoorPanelGlassSize = "22 x 36" And DoorPanelGlassMoulding = "Clear Vent" And GrillePresence = False) Then 'PK20.591
                            LeadTimeCol.Add("Vent22x36NoGrills")
                        ElseIf DoorPanelGlassSize = "22 x 48" And DoorPanelGlassMoulding = "Clear Vent" And GrillePresence = False Then  'PK20.591
                            LeadTimeCol.Add("Vent22x48NoGrills")
                        Else
                            ' Only double or triple sealed units get keys past this point; any
                            ' other glazing method adds nothing for the glass itself.
                            Select Case DoorPanelGlassMoulding    'PK20.591 
                                Case "Double Sealed Unit", "Triple Sealed Unit"         'PK20.591
                                    Select Case DoorPanelGlassSize                      'PK20.591
                                        ' The four regular sizes get size-specific keys for Clear
                                        ' or Low-E/Argon glazing. Other glazing types fall back to
                                        ' the strength, and for these sizes Annealed adds nothing.
                                        Case "22 x 36", "22 x 48", "20 x 64", "22 x 64"
                                            Select Case DoorPanelGlazingType
                                                Case "Clear", "Low-E/Argon" 'PK3.591
                                                    Select Case DoorPanelGlassSize      'PK20.591
                                                        Case "22 x 36"
                                                            LeadTimeCol.Add("Thermo22x36Reg")
                                                        Case "22 x 48"
                                                            LeadTimeCol.Add("Thermo22x48Reg")
                                                        Case "20 x 64"
                                                            LeadTimeCol.Add("Thermo20x64Reg")
                                                        Case "22 x 64"
                                                            LeadTimeCol.Add("Thermo22x64Reg")
                                                    End Select
                                                Case Else   'PK3.591
                                                    Select Case DoorPanelGlassStrength
                                                        Case "Tempered"
                                                            LeadTimeCol.Add("ThermoCustomNonTempered")
                                                        Case "Annealed"
                                                    End Select
                                            End Select
                                            ' Grille keys are added on top of whichever glass key
                                            ' was chosen, but only for regular sizes. The Georgian
                                            ' key needs an exact match on the application's
                                            ' display name, not the pattern's.
                                            If GrillePresence = True Then       'PK20.591 
                                                LeadTimeCol.Add("ThermoRegSizeGrills")
                                                If Not IsNothing(oW.Grilleapp) And Not IsNothing(oW.Grillepattern) Then
                                                    If oW.Grilleapp.DisplayName = "Georgian 1/4"""" x 1""" Then
                                                        LeadTimeCol.Add("DoorsWithGlass1georgianGrills")
                                                    End If
                                                End If
                                            End If
                                        ' Non-regular sealed-unit sizes use the same strength and
                                        ' size-limit rule as entrance doors and get no grille
                                        ' keys.
                                        Case Else   'PK20.591
                                            Select Case DoorPanelGlassStrength
                                                Case "Tempered"
                                                    LeadTimeCol.Add("ThermoCustomNonTempered")
                                                Case "Annealed"
                                                    DoorGlassWidth = GetGlassWidth(oW)
                                                    DoorGlassHeight = GetGlassHeight(oW)
                                                    If DoorGlassWidth >= NOVATECHGLASSMAXHEIGHT Or DoorGlassHeight >= NOVATECHGLASSMAXHEIGHT Then      'PK170.591           'PK3.591
                                                        LeadTimeCol.Add("ThermoCustomTemperedCover")        'PK3.591
                                                    Else
                                                        LeadTimeCol.Add("ThermoCustomTemperedNovatech")        'PK3.591
                                                    End If
                                            End Select
                                    End Select
                            End Select
                        End If
                    Case "Verre Complete Line Select"
                        value = GetLeadTimeGlassByGlassCode(oW)                'PK20.591 
                        If value = 0 Then
                            LeadTimeCol.Add("DECLiteVerreSelectStandard")
                        End If
                    Case "Trimlite Complete Line Glass"
                        value = GetLeadTimeGlassByGlassCode(oW)                'PK20.591 
                        If value = 0 Then
                            LeadTimeCol.Add("DECLiteTrimliteStandard")
                        End If
                    Case "Specialty Complete Line Glass"
                        value = GetLeadTimeGlassByGlassCode(oW)                'PK20.591 
                        If value = 0 Then
                            LeadTimeCol.Add("DECLiteSpecialtyStandard")
                        End If
                    ' Both Vitre-Art families add the standard key directly, without a glass code
                    ' lookup.
                    Case "Vitre-Art Quick Ship Glass", "Vitre-Art Complete Line Glass"         'PK6.591
                        LeadTimeCol.Add("DECLiteVitreArtStandard")
                End Select
                ' This check runs after the family branch for every family, including No Glass, so
                ' an aluminum-exterior moulding always adds its key alongside any glass key.
                If GetCurrentAnswerBackendName(oW, "Door Panel", qDOORPANELGLASSMOULDING) = "PVC Interior / Aluminum Ext" Then             'PK3.591
                    LeadTimeCol.Add("AluminiumGlassMouldingStandard")                                                       'PK3.591
                End If

            ' Single sidelites read the sidelite panel grid. For most families, the option answer
            ' from the unit type grid decides between standard and non-standard keys.
            Case ProductTypes.Sidelite
                SideliteGlassFamily = GetCurrentAnswerBackendName(oW, "Sidelite Panel", "Sidelite Glass Family")
                SideliteGrillePresence = GetCurrentAnswerBackendName(oW, qgUNITTYPE, "Direct Set Sidelite Options")       'PK20.591
                SideliteGlassSize = GetCurrentAnswerBackendName(oW, "Sidelite Panel", qSIDELITEGLASSSIZE)         'PK20.591
                Select Case SideliteGlassFamily
                    Case "No Glass"
                    Case "Novatech Quick Ship Glass", "Specialty Quick Ship Glass", "Verre Quick Ship Select", "Trimlite Quick Ship Glass", "Standard Quick Ship"
                        LeadTimeCol.Add("DECLitePreferedSelection") 'PK20.591
                    Case "Novatech Complete Line Glass"
                        value = GetLeadTimeGlassByGlassCode(oW)                'PK20.591 
                        If value = 0 Then
                            Select Case SideliteGrillePresence
                                ' Any of these six option answers counts as non-standard. Every
                                ' other answer, including an empty one, gives the standard key.
                                Case "Full Lite", "64", "1/2 Lite", "3/4 Lite", "53", "Other"
                                    LeadTimeCol.Add("DECLiteNovatechNonStandard")
                                Case Else
                                    LeadTimeCol.Add("DECLiteNovatechStandard")
                            End Select
                        End If
                    Case "Specialty Complete Line Glass"
                        value = GetLeadTimeGlassByGlassCode(oW)                'PK20.591 
                        If value = 0 Then
                            Select Case SideliteGrillePresence
                                Case "Full Lite", "64", "1/2 Lite", "3/4 Lite", "53", "Other"
                                    LeadTimeCol.Add("DECLiteSpecialtyNonStandard")
                                Case Else
                                    LeadTimeCol.Add("DECLiteSpecialtyStandard")
                            End Select
                        End If
                    Case "Verre Complete Line Select"
                        value = GetLeadTimeGlassByGlassCode(oW)                'PK20.591 
                        If value = 0 Then
                            Select Case SideliteGrillePresence
                                Case "Full Lite", "64", "1/2 Lite", "3/4 Lite", "53", "Other"
                                    LeadTimeCol.Add("DECLiteVerreSelectNonStandard")
                                Case Else
                                    LeadTimeCol.Add("DECLiteVerreSelectStandard")
                            End Select
                        End If
                    Case "Trimlite Complete Line Glass"
                        value = GetLeadTimeGlassByGlassCode(oW)                'PK20.591 
                        If value = 0 Then
                            Select Case SideliteGrillePresence
                                Case "Full Lite", "64", "1/2 Lite", "3/4 Lite", "53", "Other"
                                    LeadTimeCol.Add("DECLiteTrimliteNonStandard")
                                Case Else
                                    LeadTimeCol.Add("DECLiteTrimliteStandard")
                            End Select
                        End If
                    ' Vitre-Art skips the glass code lookup, so it always adds exactly one key.
                    Case "Vitre-Art Quick Ship Glass", "Vitre-Art Complete Line Glass"
                        Select Case SideliteGrillePresence
                            Case "Full Lite", "64", "1/2 Lite", "3/4 Lite", "53", "Other"
                                LeadTimeCol.Add("DECLiteVitreArtNonStandard")
                            Case Else
                                LeadTimeCol.Add("DECLiteVitreArtStandard")
                        End Select
                    ' Unlike the door panel branch, there is no vent shortcut and no sealed-unit
                    ' check here. The option key, the glazing key and the grille keys are each
                    ' decided independently, and all of them can be added together.
                    Case "Standard Complete Line"
                        ' Despite its name, this is true when grilles are present, using the same
                        ' test as the door panel.
                        Dim SidelitesFullLite As Boolean
                        SidelitesFullLite = False
                        If Not IsNothing(oW.Grilleapp) And Not IsNothing(oW.Grillepattern) Then
                            If Not oW.Grilleapp.DisplayName = "None" And Not oW.Grillepattern.DisplayName = "None" Then
                                SidelitesFullLite = True
                            End If
                        End If
                        SideliteGlassMoulding = GetCurrentAnswerBackendName(oW, "Sidelite Panel", "Standard Glazing Method")     'PK20.591
                        SideliteGlassStrength = GetCurrentAnswerBackendName(oW, "Sidelite Panel", "Standard Glass Strength")    'PK20.591
                        SideliteGlazingType = GetCurrentAnswerBackendName(oW, "Sidelite Panel", "Standard Glazing Type")     'PK3.591
                        Select Case SideliteGrillePresence
                            Case "Full Lite", "64", "1/2 Lite", "3/4 Lite", "53", "Other"
                                LeadTimeCol.Add("SideLitesFullorKickPanel")             'PK20.591
                            Case Else
                        End Select
                        Select Case SideliteGlazingType
                            Case "Clear", "Low-E/Argon" 'PK3.591
                                ' A Clear or Low-E/Argon sidelite whose size is not one of these
                                ' four adds no glazing key.
                                Select Case SideliteGlassSize      'PK20.591
                                    Case "22 x 36"
                                        LeadTimeCol.Add("Thermo22x36Reg")
                                    Case "22 x 48"
                                        LeadTimeCol.Add("Thermo22x48Reg")
                                    Case "20 x 64"
                                        LeadTimeCol.Add("Thermo20x64Reg")
                                    Case "22 x 64"
                                        LeadTimeCol.Add("Thermo22x64Reg")
                                End Select
                            Case Else   'PK3.591
                                Select Case SideliteGlassStrength
                                    Case "Tempered"
                                        LeadTimeCol.Add("ThermoCustomNonTempered")
                                    Case "Annealed"
                                        SideliteGlassWidth = GetGlassWidth(oW)
                                        ' This is the same limit test as for door glass: either
                                        ' dimension at or above the limit chooses the cover key.
                                        SideliteGlassHeight = GetGlassHeight(oW)
                                        If SideliteGlassWidth >= NOVATECHGLASSMAXHEIGHT Or SideliteGlassHeight >= NOVATECHGLASSMAXHEIGHT Then      'PK170.591         'PK3.591
                                            LeadTimeCol.Add("ThermoCustomTemperedCover")
                                        Else
                                            LeadTimeCol.Add("ThermoCustomTemperedNovatech")
                                        End If
                                End Select
                        End Select
                        ' Grille keys follow the glazing key, and as on the door panel the
                        ' Georgian key depends only on the application's display name.
                        If SidelitesFullLite = True Then
                            LeadTimeCol.Add("ThermoRegSizeGrills")  'PK20.591
                            If Not IsNothing(oW.Grilleapp) And Not IsNothing(oW.Grillepattern) Then
                                If oW.Grilleapp.DisplayName = "Georgian 1/4"""" x 1""" Then
                                    LeadTimeCol.Add("DoorsWithGlass1georgianGrills")    'PK20.591
                                End If
                            End If
                        End If
                End Select

                ' As with the door panel, the aluminum-exterior moulding key is added for every
                ' sidelite family, including No Glass.
                If GetCurrentAnswerBackendName(oW, "Sidelite Panel", qSIDELITEGLASSMOULDING) = "PVC Interior / Aluminum Ext" Then             'PK3.591
                    LeadTimeCol.Add("AluminiumGlassMouldingStandard")                                                       'PK3.591
                End If

        End Select
        ' Only a positive number from the glass code lookup is returned. Each call follows at most
        ' one family branch, so value is set at most once.
        If value > 0 Then
            GlassLeadTime = value
        End If
        Return GlassLeadTime
    End Function

    ''' <summary>
    ''' Adds transom frame keys for entrance products only. Frame materials other than Welded PVC or
    ''' Wood add nothing.
    ''' </summary>
    Private Sub GetLeadTimeTransom(ByVal oW As Window, ByRef LeadTimeCol As Collection)   'PK20.591
        Dim TransomFrameMaterial As String          'PK20.591
        If oW.ProductType = ProductTypes.Entrance Then          'PK20.591
            TransomFrameMaterial = GetCurrentAnswerBackendName(oW, qgFRAME, "Transom Frame Material")  'PK20.591
            Select Case TransomFrameMaterial
                Case "Welded PVC"
                    LeadTimeCol.Add("TransomRectangularPVCFrame")       'PK20.591
                    ' A PVC transom always gets the rectangular frame key. Rectangles add nothing
                    ' more; square, half-circle-head and square-head shapes add the standard-shape
                    ' key; every other shape adds the custom-shape key. For example, a Square
                    ' shape yields TransomRectangularPVCFrame followed by
                    ' TransomPVCFrameStandardShape.
                    Select Case oW.Shape
                        Case WindowTypes.Rectangle
                        Case WindowTypes.Square, WindowTypes.SingleHalfCircleHead, WindowTypes.SingleSquareHead
                            LeadTimeCol.Add("TransomPVCFrameStandardShape")     'PK20.591
                        Case Else
                            LeadTimeCol.Add("TransomPVCFrameCustomShape")       'PK20.591
                    End Select
                Case "Wood"
                    LeadTimeCol.Add("TransomRectangularWoodFrame")      'PK20.591
                    ' For wood frames the shape is checked, but no case adds a key, so every wood
                    ' transom gets only the rectangular wood frame key.
                    Select Case oW.Shape
                        Case WindowTypes.Square, WindowTypes.Rectangle
                        Case WindowTypes.SingleHalfCircleHead, WindowTypes.SingleSquareHead
                    End Select
            End Select
        End If
    End Sub
#End Region


End Class
