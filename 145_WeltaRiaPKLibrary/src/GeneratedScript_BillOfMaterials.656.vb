' Wraps single windows, and one grille, in small holder classes nested in the bill-of-materials
' script, and copies out the facts that the script's rules read. Each constructor stores the
' object first. It then calls InitOtherFields to read the product type, its text name or the
' product configuration. Last, each InitQuestions method finds one named question, first on the
' window and then on its parent window, and keeps that question's current answer. Every value is a
' snapshot taken at construction, so later changes to the window are not seen. The CFNotSet_/CF_
' flag pairs are declared here, but no code in these classes writes them.
Imports ZALDETIA.Framework
Imports System
Imports System.Web
Imports System.Windows.Forms
Imports ZALDETIA.Framework.DataAccessInterface
Imports WeltaRia.GlazingDefaultsAndUtilities
Imports ZALDETIA.GlazingDefaults
Imports WeltaRia.AllEventEnums
Imports WeltaRia.CRMInterface
Imports ZALDETIA.Framework.ProjectLibrary.Genesis3UsageEnums
Imports WeltaRia.ProjectUiLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ' passing around a Grille
    Partial Private Class GrilleAppInfo_WNAIE996

        ''' <summary>
        ''' The constructor stores the grille before it calls InitOtherFields, so that step runs
        ''' with ga already set.
        ''' </summary>
        <JitInPKCaching>
        Public Sub New(ByVal ga As AGrilleApp)
            Me.ga = ga
            ' Initialization happens once, here. Nothing in the class calls InitOtherFields again,
            ' so values read from the grille stay as they were at construction.
            Me.InitOtherFields()
        End Sub
    End Class 'GrilleAppInfo_WNAIE996


    ''' <summary>
    ''' Holds a window, its product type and two flag pairs. Only the product type is filled during
    ''' construction. Each flag keeps its starting value until code outside this class assigns it.
    ''' </summary>
    Private Class WindowInfo_WNAIE861
        Public oWindow As AWindow
        ''' <summary>
        ''' An enum field initialized to Nothing gets the zero value of ProductTypes. It keeps that
        ''' value when the window passed in is Nothing.
        ''' </summary>
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Starts True while CF_AcI755Cpto starts False. A reader must check this field before
        ''' trusting CF_AcI755Cpto, because False there cannot be told apart from "never set".
        ''' </summary>
        Public CFNotSet_AcI755Cpto As Boolean = True
        Public CF_AcI755Cpto As Boolean
        ''' <summary>
        ''' Same pairing as above, for CF_AcI755Cmts. Both pairs start unset no matter what the
        ''' window holds.
        ''' </summary>
        Public CFNotSet_AcI755Cmts As Boolean = True
        Public CF_AcI755Cmts As Boolean
        <JitInPKCaching>
        Private Sub InitOtherFields()
            ' The guard lets a holder be built around Nothing without error, and iPType then stays
            ' at the zero value.
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            ' The window must be assigned before InitOtherFields runs, because that method returns
            ' at once while oWindow is still Nothing.
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class 'WindowInfo_WNAIE861


    ''' <summary>
    ''' The same fields and flag pairs as WindowInfo_WNAIE861, but a distinct type. Instances and
    ''' flags of one are never seen by code that works with the other.
    ''' </summary>
    Private Class WindowInfo_WNAIE862
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        Public CFNotSet_AcI755Cpto As Boolean = True
        Public CF_AcI755Cpto As Boolean
        Public CFNotSet_AcI755Cmts As Boolean = True
        Public CF_AcI755Cmts As Boolean
        <JitInPKCaching>
        Private Sub InitOtherFields()
            ' Same guard as above. A Nothing window leaves iPType at the zero value of
            ' ProductTypes.
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            ' The assignment comes before initialization, for the same reason as in the other
            ' holders.
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class 'WindowInfo_WNAIE862


    ' for Openings to know if they have Toplites
    Private Class WindowInfo_WNAIE543
        ''' <summary>
        ''' This holder has no initialization step. Construction reads nothing from the window and
        ''' accepts Nothing without any check.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' Starts True, which marks CF_IsToplitePresent as not yet determined. The constructor
        ''' never changes either field.
        ''' </summary>
        Public CFNotSet_IsToplitePresent As Boolean = True
        Public CF_IsToplitePresent As Boolean

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
        End Sub

    End Class 'WindowInfo_WNAIE543


    ''' <summary>
    ''' Caches the door panel and sidelite panel U values of a window as floats, along with the
    ''' window's product type. Both lookups run during construction.
    ''' </summary>
    Private Class WindowInfo_WNAIE658
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_UvaluemetricFreeNumeric As Question
        ''' <summary>
        ''' -1 stays when no question is found on the window or its parent. A found question
        ''' overwrites it with whatever value it currently holds, even -1 itself.
        ''' </summary>
        Public QV2_DoorPanel_UvaluemetricFloatValue As Single = -1
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric As Question
        Public QV4_SidelitePanel_SideliteUvaluemetricFloatValue As Single = -1
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            ' The window's own group is tried first. A group or question missing here is not an
            ' error; it only leaves the field Nothing for the parent fallback.
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                ' The question lookup is attempted only when the group exists. Otherwise the field
                ' stays Nothing.
                Q2_DoorPanel_UvaluemetricFreeNumeric = Group1_DoorPanel.Questions("U value metric")
            End If
            ' The fallback applies only when the window has a parent. A top-level window missing
            ' the group keeps Nothing and the -1 value.
            If oWindow.ParentWindow IsNot Nothing Then
                ' oQGs only receives the group handed back by FindQuestion and is dropped
                ' afterwards. The question argument is the one the code goes on to use.
                Dim oQGs As QuestionGroup = Nothing
                If Q2_DoorPanel_UvaluemetricFreeNumeric Is Nothing Then
                    ' Example: a child window without a Door Panel group, whose parent answers U
                    ' value metric with 1.4, ends with QV2 = 1.4. The same window with no parent
                    ' keeps -1.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "U value metric", oQGs, Q2_DoorPanel_UvaluemetricFreeNumeric)
                End If
            End If
            If Q2_DoorPanel_UvaluemetricFreeNumeric IsNot Nothing Then
                ' Copies the value as it is now. Changing the answer later does not update this
                ' field.
                QV2_DoorPanel_UvaluemetricFloatValue = Q2_DoorPanel_UvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions2()
            'locate Question 
            If oWindow Is Nothing Then Return
            ' The sidelite lookup does not depend on the door result. One can succeed while the
            ' other leaves its field at -1.
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric = Group3_SidelitePanel.Questions("Sidelite U value metric")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric Is Nothing Then
                    ' The parent is searched only when the window itself gave no sidelite
                    ' question.
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite U value metric", oQGs, Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric)
                End If
            End If
            If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric IsNot Nothing Then
                QV4_SidelitePanel_SideliteUvaluemetricFloatValue = Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            ' Each InitQuestions call is guarded on its own, so their order among themselves does
            ' not matter. They do need oWindow to be set first.
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class 'WindowInfo_WNAIE658


    ''' <summary>
    ''' Field-for-field the same as WindowInfo_WNAIE658, with the same door and sidelite lookups and
    ''' the same -1 fallback.
    ''' </summary>
    Private Class WindowInfo_WNAIE657
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_UvaluemetricFreeNumeric As Question
        Public QV2_DoorPanel_UvaluemetricFloatValue As Single = -1
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric As Question
        Public QV4_SidelitePanel_SideliteUvaluemetricFloatValue As Single = -1
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                ' Filled only when the window itself has the Door Panel group. Otherwise the
                ' parent step below decides.
                Q2_DoorPanel_UvaluemetricFreeNumeric = Group1_DoorPanel.Questions("U value metric")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q2_DoorPanel_UvaluemetricFreeNumeric Is Nothing Then
                    ' As in the other holders, the parent is consulted only when the window's own
                    ' lookup came back empty.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "U value metric", oQGs, Q2_DoorPanel_UvaluemetricFreeNumeric)
                End If
            End If
            If Q2_DoorPanel_UvaluemetricFreeNumeric IsNot Nothing Then
                QV2_DoorPanel_UvaluemetricFloatValue = Q2_DoorPanel_UvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions2()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric = Group3_SidelitePanel.Questions("Sidelite U value metric")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite U value metric", oQGs, Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric)
                End If
            End If
            If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric IsNot Nothing Then
                ' A real answer replaces -1 here. A missing question leaves the sentinel in place.
                QV4_SidelitePanel_SideliteUvaluemetricFloatValue = Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class 'WindowInfo_WNAIE657


    ' passing around a Window and its ProductType.
    Private Class WindowInfo_WNAIE453
        ''' <summary>
        ''' Keeps only the window and its product type as text. There are no questions or flags.
        ''' </summary>
        Public oWindow As AWindow
        Public sPType As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' ToString on the enum gives the member's name, so sPType holds that name. It stays
            ' Nothing when the window is Nothing.
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class


    ''' <summary>
    ''' Keeps the product type both as an enum and as text, together with the backend name of the
    ''' Mulling Construction Method answer.
    ''' </summary>
    Private Class WindowInfo_WNAIE460
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        Public sPType As String
        ''' <summary>
        ''' The Me. qualifiers in this class's lookups make no difference in behaviour; the lookup
        ''' pattern is the same as the unqualified one in the other holders.
        ''' </summary>
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            Me.Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Me.Group1_UnitType IsNot Nothing Then
                Me.Q2_UnitType_MullingConstructionMethod = Me.Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Me.Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    ' The question field itself is passed to FindQuestion, and the check below
                    ' reads that same field afterwards.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oQGs, Me.Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Me.Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                ' The answer is stored as its backend name string. It stays Nothing, not an empty
                ' string, when the question is found nowhere.
                QV2_UnitType_MullingConstructionMethodAnswer = Me.Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class 'WindowInfo_WNAIE460


    ' passing around a Window and its Product Configuration.
    Private Class WindowInfo_WNAIE454
        ''' <summary>
        ''' Keeps the product configuration and the product type name. It reads no questions.
        ''' </summary>
        Public oWindow As AWindow
        Public iPConf As ProductConfigurations = Nothing
        Public sPType As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' The configuration field starts at its zero value and changes only when a window is
            ' given.
            iPConf = oWindow.ProductConfiguration
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class 'WindowInfo_WNAIE454


    ''' <summary>
    ''' Same as WindowInfo_WNAIE454, plus the Mulling Construction Method answer found with the
    ''' parent fallback.
    ''' </summary>
    Private Class WindowInfo_WNAIE461
        Public oWindow As AWindow
        Public iPConf As ProductConfigurations = Nothing
        Public sPType As String
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPConf = oWindow.ProductConfiguration
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    ' This runs only when the window has a parent and its own Unit Type group gave
                    ' no answer.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oQGs, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class 'WindowInfo_WNAIE461


    ' passing around a Window and its Product Configuration.
    Private Class WindowInfo_WNAIE455
        ''' <summary>
        ''' A separate type with exactly the fields and steps of WindowInfo_WNAIE454.
        ''' </summary>
        Public oWindow As AWindow
        Public iPConf As ProductConfigurations = Nothing
        Public sPType As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPConf = oWindow.ProductConfiguration
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub

    End Class 'WindowInfo_WNAIE455


    ''' <summary>
    ''' A separate type with exactly the fields and steps of WindowInfo_WNAIE461.
    ''' </summary>
    Private Class WindowInfo_WNAIE462
        Public oWindow As AWindow
        Public iPConf As ProductConfigurations = Nothing
        Public sPType As String
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPConf = oWindow.ProductConfiguration
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_MullingConstructionMethod = Group1_UnitType.Questions("Mulling Construction Method")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q2_UnitType_MullingConstructionMethod Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Mulling Construction Method", oQGs, Q2_UnitType_MullingConstructionMethod)
                End If
            End If
            If Q2_UnitType_MullingConstructionMethod IsNot Nothing Then
                ' Left Nothing when neither the window nor its parent has the question.
                QV2_UnitType_MullingConstructionMethodAnswer = Q2_UnitType_MullingConstructionMethod.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class 'WindowInfo_WNAIE462

    ' for openings to determine if they are the Customer Mainunit
    Private Class WindowInfo_WNAIE1127
        ''' <summary>
        ''' Keeps the product type and a flag pair. The constructor never evaluates the flag.
        ''' </summary>
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        ''' <summary>
        ''' Starts True, so CF_IsThisWindowTheMainUnit means nothing until other code has cleared
        ''' this field and set that one.
        ''' </summary>
        Public CFNotSet_IsThisWindowTheMainUnit As Boolean = True
        Public CF_IsThisWindowTheMainUnit As Boolean
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub


        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
        End Sub
    End Class 'WindowInfo_WNAIE1127



    'passing around a Window and its Product Type and Product Branding
    Private Class WindowInfo_WNAIE865
        ''' <summary>
        ''' Keeps the product type name, a flag pair and the Product Branding answer. It has no
        ''' enum-typed product field.
        ''' </summary>
        Public oWindow As AWindow
        Public sPType As String
        ''' <summary>
        ''' Like the other flag pairs, it starts True and is not touched during construction.
        ''' </summary>
        Public CFNotSet_IsClientD1994 As Boolean = True
        Public CF_IsClientD1994 As Boolean
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_ProductBranding As Question
        Public QV2_UnitType_ProductBrandingAnswer As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            ' Only the text form of the product type is kept. Code that needs the enum cannot get
            ' it from this holder except through oWindow.
            sPType = oWindow.ProductType.ToString
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group1_UnitType = oWindow.QuestionGroups("Unit Type")
            If Group1_UnitType IsNot Nothing Then
                Q2_UnitType_ProductBranding = Group1_UnitType.Questions("Product Branding")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q2_UnitType_ProductBranding Is Nothing Then
                    ' Branding defined on the parent counts as the window's answer when the window
                    ' has none of its own.
                    oWindow.ParentWindow.FindQuestion("Unit Type", "Product Branding", oQGs, Q2_UnitType_ProductBranding)
                End If
            End If
            If Q2_UnitType_ProductBranding IsNot Nothing Then
                ' The branding answer is kept as its backend name, or stays Nothing if it is
                ' missing everywhere.
                QV2_UnitType_ProductBrandingAnswer = Q2_UnitType_ProductBranding.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class 'WindowInfo_WNAIE865


    ' passing around a Window and Door type information
    Private Class WindowInfo_WNAIE662
        ''' <summary>
        ''' Another holder with the door and sidelite U value lookups of WindowInfo_WNAIE658,
        ''' including the -1 default for values that were not found.
        ''' </summary>
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        Public Group1_DoorPanel As QuestionGroup
        Public Q2_DoorPanel_UvaluemetricFreeNumeric As Question
        Public QV2_DoorPanel_UvaluemetricFloatValue As Single = -1
        Public Group3_SidelitePanel As QuestionGroup
        Public Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric As Question
        Public QV4_SidelitePanel_SideliteUvaluemetricFloatValue As Single = -1
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group1_DoorPanel = oWindow.QuestionGroups("Door Panel")
            If Group1_DoorPanel IsNot Nothing Then
                Q2_DoorPanel_UvaluemetricFreeNumeric = Group1_DoorPanel.Questions("U value metric")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q2_DoorPanel_UvaluemetricFreeNumeric Is Nothing Then
                    ' A question found on the window always takes precedence over the parent,
                    ' which is searched only on a miss.
                    oWindow.ParentWindow.FindQuestion("Door Panel", "U value metric", oQGs, Q2_DoorPanel_UvaluemetricFreeNumeric)
                End If
            End If
            If Q2_DoorPanel_UvaluemetricFreeNumeric IsNot Nothing Then
                QV2_DoorPanel_UvaluemetricFloatValue = Q2_DoorPanel_UvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions2()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group3_SidelitePanel = oWindow.QuestionGroups("Sidelite Panel")
            If Group3_SidelitePanel IsNot Nothing Then
                Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric = Group3_SidelitePanel.Questions("Sidelite U value metric")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Sidelite Panel", "Sidelite U value metric", oQGs, Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric)
                End If
            End If
            If Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric IsNot Nothing Then
                QV4_SidelitePanel_SideliteUvaluemetricFloatValue = Q4_SidelitePanel_SideliteUvaluemetricFreeNumeric.CurrentFloatValue
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
            Me.InitQuestions2()
        End Sub

    End Class 'WindowInfo_WNAIE662


    ' for Openings to know if they have Toplites
    Private Class WindowInfo_WNAIE429
        ''' <summary>
        ''' Reads the Transom Frame Material answer from the Frame group and keeps its backend name
        ''' along with the product type.
        ''' </summary>
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                ' A missing Frame group and a Frame group without this question give the same
                ' result: Nothing, then the parent fallback.
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oQGs, Q2_Frame_TransomFrameMaterial)
                End If
            End If
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
                ' Stays Nothing when no question is found. Unlike the float holders, there is no
                ' sentinel value.
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class 'WindowInfo_WNAIE429


    ' for Openings to know if they have Toplites
    Private Class WindowInfo_WNAIE439
        ''' <summary>
        ''' Identical in fields and lookup to WindowInfo_WNAIE429, but a distinct type.
        ''' </summary>
        Public oWindow As AWindow
        Public iPType As ProductTypes = Nothing
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_TransomFrameMaterial As Question
        Public QV2_Frame_TransomFrameMaterialAnswer As String
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            'locate Question 
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                Dim oQGs As QuestionGroup = Nothing
                If Q2_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oQGs, Q2_Frame_TransomFrameMaterial)
                End If
            End If
            If Q2_Frame_TransomFrameMaterial IsNot Nothing Then
                QV2_Frame_TransomFrameMaterialAnswer = Q2_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
        End Sub

        <JitInPKCaching>
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            Me.InitOtherFields()
            Me.InitQuestions1()
        End Sub

    End Class 'WindowInfo_WNAIE439

    Partial Private Class WindowInfo_WNAIE525
        ''' <summary>
        ''' Reads three Frame questions in one pass. Two answers are kept as backend names and one
        ''' as a number.
        ''' </summary>
        Public oWindow As AWindow
        ''' <summary>
        ''' There is no explicit initializer here, but the default is the same zero value that the
        ''' other holders set with Nothing.
        ''' </summary>
        Public iPType As ProductTypes
        Public Group1_Frame As QuestionGroup
        Public Q2_Frame_JambWidth As Question
        Public QV2_Frame_JambWidthAnswer As String
        Public Q3_Frame_TransomFrameMaterial As Question
        Public QV3_Frame_TransomFrameMaterialAnswer As String
        Public Q4_Frame_CustomExteriorJambExtensionDepthFreeNumeric As Question
        <JitInPKCaching>
        Private Sub InitOtherFields()
            If oWindow Is Nothing Then Return
            iPType = oWindow.ProductType
        End Sub

        <JitInPKCaching>
        Private Sub InitQuestions1()
            ' Returns before any lookup, so all three questions stay Nothing when the window is
            ' Nothing.
            If oWindow Is Nothing Then Return
            Group1_Frame = oWindow.QuestionGroups("Frame")
            ' A single group lookup serves all three questions. Each one still falls back to the
            ' parent on its own below.
            If Group1_Frame IsNot Nothing Then
                Q2_Frame_JambWidth = Group1_Frame.Questions("Jamb Width")
                Q3_Frame_TransomFrameMaterial = Group1_Frame.Questions("Transom Frame Material")
                Q4_Frame_CustomExteriorJambExtensionDepthFreeNumeric = Group1_Frame.Questions("Custom Exterior Jamb Extension Depth")
            End If
            If oWindow.ParentWindow IsNot Nothing Then
                ' oQGs is shared by all three FindQuestion calls and may be overwritten each time.
                ' Only the question arguments are kept.
                Dim oQGs As QuestionGroup = Nothing
                If Q2_Frame_JambWidth Is Nothing Then
                    ' Each question is checked separately, so a window can take Jamb Width from
                    ' itself and the other two from its parent.
                    oWindow.ParentWindow.FindQuestion("Frame", "Jamb Width", oQGs, Q2_Frame_JambWidth)
                End If
                If Q3_Frame_TransomFrameMaterial Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Transom Frame Material", oQGs, Q3_Frame_TransomFrameMaterial)
                End If
                If Q4_Frame_CustomExteriorJambExtensionDepthFreeNumeric Is Nothing Then
                    oWindow.ParentWindow.FindQuestion("Frame", "Custom Exterior Jamb Extension Depth", oQGs, Q4_Frame_CustomExteriorJambExtensionDepthFreeNumeric)
                End If
            End If
            ' Answers are read only after both lookup stages. A question found through the parent
            ' is therefore read the same way as one found locally.
            If Q2_Frame_JambWidth IsNot Nothing Then
                QV2_Frame_JambWidthAnswer = Q2_Frame_JambWidth.CurrentAnswerBackendName
            End If
            If Q3_Frame_TransomFrameMaterial IsNot Nothing Then
                QV3_Frame_TransomFrameMaterialAnswer = Q3_Frame_TransomFrameMaterial.CurrentAnswerBackendName
            End If
            If Q4_Frame_CustomExteriorJambExtensionDepthFreeNumeric IsNot Nothing Then
                ' Unlike the two answers above, this question is read as a number through
                ' CurrentFloatValue.
                QV4_Frame_CustomExteriorJambExtensionDepthFloatValue = Q4_Frame_CustomExteriorJambExtensionDepthFreeNumeric.CurrentFloatValue
            End If
        End Sub
    End Class

End Class
