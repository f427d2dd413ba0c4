' Supplies the fixed wording for door-configuration limitation rules. Each private function takes
' no arguments and returns one constant string, and the number in its name identifies the rule the
' text belongs to. Most messages come as an English and a French function for the same notice.
' These partners sit near each other but are not always adjacent or in id order, and some ids
' return exactly the same text as another id. The functions keep no state and read no input, so
' they can be called in any order. Nothing here decides whether a limitation applies; the
' functions only give the text for a known rule id.
Imports System
Imports System.Data
Imports System.Array
Imports System.Math
Imports Microsoft.VisualBasic
Imports WeltaRia.CoreDataClassLibrary
Imports WeltaRia.CoreDataInterface
Imports WeltaRia.CommonLibrary
Imports ZALDETIA.Interfaces.ParadigmPlusLibrary
Imports ZALDETIA.DataServices.ParadigmPlusLibrary
Imports Legacy2PGSA = WeltaRia.PKLibrary


Partial Public Class GeneratedScript_CalcLimitations
	Inherits NonCS_CalcLimitations
#Region " Rule Messages "

	'Enter message rules for Limitations here
	'format is function GetRuleMessage_RuleId


	Private Function GetRuleMessage_56470() As String
		' Returns the English warning that an 8' door without multipoint hardware has no warping
		' warranty. Function 56471 just below holds the French wording, so the two texts only stay
		' consistent if both are edited together.
		Return "Please note that there is no warranty on warping on 8' door without multipoint hardware."
	End Function
	''' <summary>
	''' French counterpart of 56470. Accented letters such as the è in système are part of the
	''' literal and come back exactly as written, with no translation or lookup at run time.
	''' </summary>
	Private Function GetRuleMessage_56471() As String
		Return "Veuillez notez qu'il n'y a pas de garantie contre le gauchissement sur les panneaux de 8' sans système multipoint."
	End Function
	''' <summary>
	''' Inside a Visual Basic string a doubled quote stands for one quote character, so the caller
	''' receives 1 1/2" and 1 5/8". Dropping one quote of a pair would end the literal early, and
	''' the file would not compile.
	''' </summary>
	Private Function GetRuleMessage_57179() As String
		Return "Veuillez notez que les jambages 1 1/2"" et 1 5/8"" ont une rainure côté intérieur (pour pouvoir recevoir du recouvrement)"
	End Function
	''' <summary>
	''' English partner of 57179, naming the same two jamb widths with the same doubled-quote
	''' escaping. The blank line before End Function has no effect on the returned value.
	''' </summary>
	Private Function GetRuleMessage_57180() As String
		Return "Please note that 1 1/2"" and 1 5/8"" jambs have a groove on the inside jamb (to receive interior capping)."

	End Function
	''' <summary>
	''' 57332 and 57335 return the same English sentence, and 57333 and 57334 return the same French
	''' one. Each language therefore has two rule ids sharing one wording, and rewording a language
	''' means editing both of its ids.
	''' </summary>
	Private Function GetRuleMessage_57332() As String
		Return "You have selected a flat glass moulding with a decorative lite, Please verify your answer."
	End Function
	''' <summary>
	''' The returned French text ends with a space after the final period, and 57334 below has the
	''' same trailing space. That space is part of the value every caller receives.
	''' </summary>
	Private Function GetRuleMessage_57333() As String
		Return "Vous avez choisi une moulure à vitre plate avec un verre décoratif. SVP vérifier votre choix. "
	End Function
	Private Function GetRuleMessage_57334() As String
		Return "Vous avez choisi une moulure à vitre plate avec un verre décoratif. SVP vérifier votre choix. "
	End Function
	Private Function GetRuleMessage_57335() As String
		Return "You have selected a flat glass moulding with a decorative lite, Please verify your answer."
	End Function
	''' <summary>
	''' French text for the painted-door, unpainted-grille check. Its English partner 57572 is
	''' shorter but asks for the same verification.
	''' </summary>
	Private Function GetRuleMessage_57571() As String
		Return "Attention, votre porte est peinte mais vos carrelages ne le sont pas. Veuillez vérifier votre réponse."
	End Function
	Private Function GetRuleMessage_57572() As String
		Return "Your door is painted but not your grills. Please verify."
	End Function
	''' <summary>
	''' The 5-inch exterior extension ceiling exists here only as words; nothing in these functions
	''' computes or checks it. Changing the limit means editing 57675 and 57676 together.
	''' </summary>
	Private Function GetRuleMessage_57675() As String
		Return "Attention, l'extension de jambage extérieure ne peut pas excéder 5 pouces. Veuillez ajuster votre réponse"
	End Function
	Private Function GetRuleMessage_57676() As String
		Return "The exterior extension cannot exceed 5 inches. Please adjust your answer."
	End Function
	''' <summary>
	''' French message for an outswing door with a capping clip. English partner 57825 gives the
	''' same notice that the clip ends up on the inside.
	''' </summary>
	Private Function GetRuleMessage_57824() As String
		Return "Vous avez sélectionné une porte ouvrant extérieur avec une moulure de retenue de recouvrement. Cette dernière se retrouvera à l'intérieur du cadre. Veuillez vérifier votre choix."
	End Function
	Private Function GetRuleMessage_57825() As String
		Return "You have selected an outswing door with an Capping Clip.The clip will be on the inside of the door. Please verify."
	End Function
	''' <summary>
	''' English notice about the screen's side, with 76080 below as its French partner. Here the
	''' English id comes first and is the lower number.
	''' </summary>
	Private Function GetRuleMessage_76079() As String
		Return "Please note that your screen will be on the interior of your door"
	End Function
	Private Function GetRuleMessage_76080() As String
		Return "Veuillez noter que votre mousticaire sera a l'intérieur de votre porte."
	End Function
	''' <summary>
	''' 58996 and 58998 return identical English text, and 58997 and 58999 return identical French
	''' text. A brickmould that does not sit on a sill therefore has two ids per language.
	''' </summary>
	Private Function GetRuleMessage_58996() As String
		Return "You have selected a brickmould that will not sit on a sill. This is not recommended."
	End Function
	Private Function GetRuleMessage_58997() As String
		Return "Vous avez choisi une moulure à brique qui ne finira pas sur un seuil. Ceci n'est pas recommandé."
	End Function
	Private Function GetRuleMessage_58998() As String
		Return "You have selected a brickmould that will not sit on a sill. This is not recommended."
	End Function
	Private Function GetRuleMessage_58999() As String
		Return "Vous avez choisi une moulure à brique qui ne finira pas sur un seuil. Ceci n'est pas recommandé."
	End Function
	''' <summary>
	''' States an equality rather than a bound: with a brickmould running to the ground, sill depth
	''' and jamb depth must match. For example, a 6 9/16 inch jamb needs a 6 9/16 inch sill.
	''' </summary>
	Private Function GetRuleMessage_80735() As String
		Return "Avec une moulure à brique qui va jusqu'au sol, la profondeur du seuil doit égaler la profondeur du jambage."
	End Function
	Private Function GetRuleMessage_80736() As String
		Return "With a brickmould flush with the ground, the sill depth must be the same as the jamb depth."
	End Function
	''' <summary>
	''' English text for a slab search that found no match for the entered dimensions; 86295 is the
	''' French version.
	''' </summary>
	Private Function GetRuleMessage_86294() As String
		Return "No slab that matches the dimensions entered could be found. Please adjust in consequence."
	End Function
	Private Function GetRuleMessage_86295() As String
		Return "Aucun panneau d'acier correspondant au dimensions entrées n'a pu être trouvé. Veuillez ajuster en conséquence."
	End Function
	''' <summary>
	''' 75 7/8 is 75.875 inches. 59277 and its French partner 59278 ask for a new frame height.
	''' 66681 and 66682 state the same limit but only ask to check availability with the supplier.
	''' </summary>
	Private Function GetRuleMessage_59277() As String
		Return "The maximum panel height for this slab width is 75 7/8. Please adjust your frame height."
	End Function
	Private Function GetRuleMessage_66681() As String
		Return "The maximum panel height for this slab width is 75 7/8. Verify availability with supplier before ordering."
	End Function
	Private Function GetRuleMessage_59278() As String
		Return "La hauteur maximale du panneau pour cette largeur est de 75 7/8. Veuillez ajuster la hauteur de votre cadre."
	End Function
	Private Function GetRuleMessage_66682() As String
		Return "La hauteur maximale du panneau pour cette largeur est de 75 7/8. Vérifier la disponibilité avec le fournisseur avant de placer la commande."
	End Function
	''' <summary>
	''' 41 3/4 is 41.75 inches, the width counterpart of the 75 7/8 height limit above; 61316
	''' carries the French text.
	''' </summary>
	Private Function GetRuleMessage_61315() As String
		Return "The maximum panel width for this slab is 41 3/4. Please adjust your frame width."
	End Function
	Private Function GetRuleMessage_61316() As String
		Return "La largeur maximale du panneau est de 41 3/4. Veuillez ajuster la largeur de votre cadre."
	End Function
	''' <summary>
	''' 108 1/2 is 108.5 inches of total sill width for an outswing door. The French partner is
	''' 81255, not the next number 81254.
	''' </summary>
	Private Function GetRuleMessage_81253() As String
		Return "The total sill width must not go beyond 108 1/2 for an outswing door."
	End Function
	Private Function GetRuleMessage_81255() As String
		Return "La largeur totale du seuil ne doit pas dépasser 108 1/2 pour une porte ouvrant vers l'extérieur."
	End Function
	''' <summary>
	''' English caution about interference between the emboss and the handle hole. Its French
	''' partner 57678 has the lower id, so pairs cannot be inferred from id order.
	''' </summary>
	Private Function GetRuleMessage_57679() As String
		Return "Attention, there might be an interference between the emboss and the handle hole. Please verify with engineering department before ordering."
	End Function
	Private Function GetRuleMessage_57678() As String
		Return "Attention, il peut y avoir interférence entre l'embossé et le perçage de poignée. SVP vérifier avec le département d'ingénierie avant de commander."
	End Function
	''' <summary>
	''' 60297 and 60299 report a panel that does not fit the chosen boring, in English and French
	''' respectively.
	''' </summary>
	Private Function GetRuleMessage_60297() As String
		Return "The panel is not compatible with the boring you selected."
	End Function
	Private Function GetRuleMessage_60299() As String
		Return "Le panneau choisi n'est pas compatible avec le perçage."
	End Function
	''' <summary>
	''' English note that internal blinds cannot be painted, paired with French 57862. 57861 and
	''' 60959 further down return the same English sentence and a near-identical French one, so four
	''' ids share this notice.
	''' </summary>
	Private Function GetRuleMessage_60958() As String
		Return "Please note that internal blinds cannot be painted."
	End Function
	Private Function GetRuleMessage_57862() As String
		Return "Veuillez notez que les stores intégrés ne peuvent être peints."
	End Function
	''' <summary>
	''' The English ids 61138 and 61139 come first and the French ids 61140 and 61141 follow. 61138
	''' pairs with 61140 for the commodity versus special order rule.
	''' </summary>
	Private Function GetRuleMessage_61138() As String
		Return "Please set all the units in your door to be either commodity or special order."
	End Function
	Private Function GetRuleMessage_61140() As String
		Return "Toutes les unités de votre configuration doivent être soit Commande Spéciale ou Commodité."
	End Function
	''' <summary>
	''' Second consistency rule, requiring all units in the door to share one construction type; the
	''' French partner is 61141.
	''' </summary>
	Private Function GetRuleMessage_61139() As String
		Return "Please set all the units in your door to be either Structural or Box-to-Box."
	End Function
	Private Function GetRuleMessage_61141() As String
		Return "Toutes les unités de votre configuration doivent être soit une construction Modulaire ou Structurale-Continue."
	End Function
	''' <summary>
	''' The double spaces between sentences are inside the literal and are returned unchanged. The
	''' French partner 65003 has the same spacing.
	''' </summary>
	Private Function GetRuleMessage_64996() As String
		Return "You have chosen an unpainted smooth fiberglass slab.  It is feasible but not typical.  Please verify."
	End Function
	Private Function GetRuleMessage_65003() As String
		Return "Vous avez choisi des panneaux en fibre de verre lisse, sans peinture.  Bien que faisable, ce n'est pas typique.  SVP vérifier."
	End Function
	''' <summary>
	''' Limits staining to door and sidelite slabs and their glass mouldings; 64995 gives the French
	''' text.
	''' </summary>
	Private Function GetRuleMessage_64994() As String
		Return "Please note that staining only applies to door/sidelite slabs, and their glass mouldings if any."
	End Function
	Private Function GetRuleMessage_64995() As String
		Return "Veuillez noter que la teinture ne s'applique qu'aux panneaux de porte et latéraux, ainsi que leurs moulures de vitrail s'il y en a."
	End Function
	''' <summary>
	''' 62698 and 62699 only ask the user to verify a door that is both stained and painted. 62694
	''' and 62695 below reject stain combined with paint on both sides and ask for a change.
	''' </summary>
	Private Function GetRuleMessage_62698() As String
		Return "You have chosen a door that is both stained and painted.  It is feasible but not typical. Please Verify."
	End Function
	Private Function GetRuleMessage_62699() As String
		Return "Vous avez choisi une porte à la fois teinte et peinturée.  Bien que faisable, ce n'est pas typique. SVP Vérifier."
	End Function
	Private Function GetRuleMessage_62694() As String
		Return "A door cannot be stained and painted on both sides.  Please paint the door on only one side, or remove the staining choice."
	End Function
	Private Function GetRuleMessage_62695() As String
		Return "Une porte ne peut pas être teinte et peinturée des deux côtés.  Veuillez ne peindre qu'un seul côté, ou enlevez votre choix de teinture."
	End Function
	''' <summary>
	''' English guidance that a jamb deeper than the standard sill should be entered through the
	''' Other choice of the Jamb Depth question, which adds the jamb extension. The French partner
	''' is 61394.
	''' </summary>
	Private Function GetRuleMessage_61386() As String
		Return "Your chosen jamb depth is greater than your standard sill depth (sill without extension).  To configure correctly, go to the Jamb Depth question, choose Other, and enter your overall jamb depth, which will add the appropriate jamb extension."
	End Function
	Private Function GetRuleMessage_61394() As String
		Return "Votre profondeur de jambage sélectionnée est plus grande que votre profondeur de seuil standard (seuil sans soufflage).  Pour configurer correctement, naviguez vers la question Largeur de Jambage, choisissez Autre, et entrez la profondeur de jambage total, ce qui ajoutera le soufflage approprié."
	End Function
	''' <summary>
	''' Minimum gap of 1.5 inches between sill and jamb depth. A 6 1/2 inch jamb needs a commercial
	''' sill at least 8 inches deep, so a 7 inch sill would not meet the rule.
	''' </summary>
	Private Function GetRuleMessage_62219() As String
		Return "A commercial sill must be at least 1.5 inches deeper than the jamb."
	End Function
	Private Function GetRuleMessage_62220() As String
		Return "Un seuil commercial doit être au moins 1.5 pouces plus profond que les jambages."
	End Function
	''' <summary>
	''' Two maximum jamb depths for different configurations: 62795 and 62797 give 10 1/2 inches,
	''' and 62796 and 62798 give 9 1/4 inches. The doubled quote before the period yields an inch
	''' mark.
	''' </summary>
	Private Function GetRuleMessage_62795() As String
		Return "The maximum jamb depth for this configuration is 10 1/2""."
	End Function
	Private Function GetRuleMessage_62797() As String
		Return "La profondeur de jambage maximale pour cette configuration est 10 1/2""."
	End Function
	Private Function GetRuleMessage_62796() As String
		Return "The maximum jamb depth for this configuration is 9 1/4""."
	End Function
	Private Function GetRuleMessage_62798() As String
		Return "La profondeur de jambage maximale pour cette configuration est 9 1/4""."
	End Function
	''' <summary>
	''' Minimum jamb depths: 64351 and 64352 give 3 9/16 (3.5625) inches, and 64353 and 64354 give 4
	''' 9/16 (4.5625) inches, exactly one inch more.
	''' </summary>
	Private Function GetRuleMessage_64351() As String
		Return "The minimum jamb depth for this configuration is 3 9/16""."
	End Function
	Private Function GetRuleMessage_64352() As String
		Return "La profondeur de jambage minimale pour cette configuration est 3 9/16""."
	End Function
	Private Function GetRuleMessage_64353() As String
		Return "The minimum jamb depth for this configuration is 4 9/16""."
	End Function
	Private Function GetRuleMessage_64354() As String
		Return "La profondeur de jambage minimale pour cette configuration est 4 9/16""."
	End Function
	''' <summary>
	''' The wording sets a strict bound: a slab shortened by exactly 5 inches still allows a
	''' multipoint lock, but one shortened by 5 1/8 inches does not. The French partner is 61287.
	''' </summary>
	Private Function GetRuleMessage_61285() As String
		Return "You may not use a multipoint lock on door slabs shortened by more than 5 inches."
	End Function
	Private Function GetRuleMessage_61287() As String
		Return "Vous ne pouvez pas utiliser la barrure multipoint sur les slabs raccourcies par plus de 5 pouces."
	End Function
	''' <summary>
	''' 65543 and 65593 state a 6-inch minimum for direct-set sidelite glass as a rule. 65710 and
	''' 65711 below only warn that a space under 6 inches may not be producible.
	''' </summary>
	Private Function GetRuleMessage_65543() As String
		Return "A direct set sidelite glass must be at least 6 inches wide."
	End Function
	Private Function GetRuleMessage_65593() As String
		Return "Un verre plein doit être au moins 6 pouces de large."
	End Function
	Private Function GetRuleMessage_65710() As String
		Return "The available space for the direct-set glass is less than 6 inches wide.  Producing such a narrow glass might not be feasible."
	End Function
	Private Function GetRuleMessage_65711() As String
		Return "L'espace disponible pour le verre plein est inférieur à 6 pouces de large.  Il se peut qu'il soit difficile ou impossible de produire un verre aussi étroit."
	End Function
	''' <summary>
	''' 66143 and 73149 return the same English sentence about an all-PVC brickmould on the box
	''' post, and neither has a French counterpart among these messages.
	''' </summary>
	Private Function GetRuleMessage_66143() As String
		Return "Please note that an all-PVC brickmould cannot be installed on the box post."
	End Function
	Private Function GetRuleMessage_73149() As String
		Return "Please note that an all-PVC brickmould cannot be installed on the box post."
	End Function
	''' <summary>
	''' Caution that the slab is discontinued; 69134 is the French version.
	''' </summary>
	Private Function GetRuleMessage_69132() As String
		Return "CAUTION: This slab has been discontinued.  It might no longer be possible to obtain this model from the supplier."
	End Function
	Private Function GetRuleMessage_69134() As String
		Return "ATTENTION: Ce panneau est discontinué.  Il se peut que ce ne soit plus possible de la commander du fournisseur."
	End Function
	''' <summary>
	''' French notice that the post is always capped on the inside, with English partner 69444. The
	''' French text calls it the astragale post and the English text the mobile post.
	''' </summary>
	Private Function GetRuleMessage_69443() As String
		Return "Veuillez notez que le poteau astragale sera toujours recouvert sur l'intérieur."
	End Function
	Private Function GetRuleMessage_69444() As String
		Return "Please note that the mobile post will always be capped on the inside."
	End Function
	''' <summary>
	''' 69723 and 69728 return the same English engineering-approval text for custom glass size, and
	''' neither has a French version here.
	''' </summary>
	Private Function GetRuleMessage_69723() As String
		Return "This door shall have to be approved by engineering due to: custom glass size."
	End Function
	''' <summary>
	''' Niagara size ceilings: the horizontal model allows 70.866 wide by 94.488 high, and the
	''' vertical model the reverse. The ids run 86774 for horizontal width, 86775 for horizontal
	''' height, 86776 for vertical width and 86777 for vertical height, which is not the order of
	''' the lines.
	''' </summary>
	Private Function GetRuleMessage_86774() As String
		Return "Width of Niagara Horizontal cannot be greater than 70.866 inches."
	End Function
	Private Function GetRuleMessage_86776() As String
		Return "Width of Niagara Vertical cannot be greater than 94.488 inches."
	End Function
	Private Function GetRuleMessage_86775() As String
		Return "Height of Niagara Horizontal cannot be greater than 94.488 inches."
	End Function
	Private Function GetRuleMessage_86777() As String
		Return "Height of Niagara Vertical cannot be greater than 70.866 inches."
	End Function
	''' <summary>
	''' 69728 and 86778 to 86781 repeat the texts of 69723 and 86774 to 86777 one for one, giving
	''' each Niagara limit two ids.
	''' </summary>
	Private Function GetRuleMessage_69728() As String
		Return "This door shall have to be approved by engineering due to: custom glass size."
	End Function
	Private Function GetRuleMessage_86778() As String
		Return "Width of Niagara Horizontal cannot be greater than 70.866 inches."
	End Function
	Private Function GetRuleMessage_86779() As String
		Return "Width of Niagara Vertical cannot be greater than 94.488 inches."
	End Function
	Private Function GetRuleMessage_86780() As String
		Return "Height of Niagara Horizontal cannot be greater than 94.488 inches."
	End Function
	Private Function GetRuleMessage_86781() As String
		Return "Height of Niagara Vertical cannot be greater than 70.866 inches."
	End Function
	''' <summary>
	''' French notice for an exterior-painted door with white weather strip; the English partner is
	''' 72188.
	''' </summary>
	Private Function GetRuleMessage_72186() As String
		Return "Vous avez choisi une porte peinturée à l'extérieur, ainsi qu'un coupe-froid blanc.  Ceci est faisable, quoique inhabituel.  Veuillez vérifier."
	End Function
	Private Function GetRuleMessage_72188() As String
		Return "You have selected an exterior-painted door with white weather strip.  This is a feasible, but unusual choice.  Please verify."
	End Function
	''' <summary>
	''' 11 7/8 is 11.875 inches of minimum sidelite width; 72785 gives the French text.
	''' </summary>
	Private Function GetRuleMessage_72779() As String
		Return "This configuration requires sidelites at least 11 7/8"" wide."
	End Function
	Private Function GetRuleMessage_72785() As String
		Return "Cette configuration requiert des latéraux d'au moins 11 7/8"" de largeur."
	End Function
	''' <summary>
	''' French note that decorative glass patterns may not line up, with English partner 74033.
	''' </summary>
	Private Function GetRuleMessage_74030() As String
		Return "Veuillez notez que dans cette configuration, il se peut que les designs des verres décoratifs ne soient pas alignés."
	End Function
	Private Function GetRuleMessage_74033() As String
		Return "Please note that in this configuration, the declite patterns may not necessarily be aligned."
	End Function
	''' <summary>
	''' Maximum sill width of 148 inches in French, with English partner 74071.
	''' </summary>
	Private Function GetRuleMessage_74068() As String
		Return "La largeur maximale du seuil pour cette configuration est de 148""."
	End Function
	Private Function GetRuleMessage_74071() As String
		Return "The maximum sill width for this configuration is 148""."
	End Function
	''' <summary>
	''' English-only message with a conditional limit: 149 1/8 (149.125) inches applies only when
	''' the base jamb depth is smaller than the base sill depth.
	''' </summary>
	Private Function GetRuleMessage_80271() As String
		Return "Protruding sill length cannot exceed 149 1/8"" if the base jamb depth is less than the base sill depth."
	End Function
	''' <summary>
	''' Base-color requirements for painting come in three pairs by side. 60951 and 60953 cover both
	''' sides with White 141, 60954 and 60955 cover the exterior, and 60961 and 60962 cover the
	''' interior.
	''' </summary>
	Private Function GetRuleMessage_60951() As String
		Return "Please choose a White 141 base color in order to paint both sides."
	End Function
	Private Function GetRuleMessage_60953() As String
		Return "Veuillez choisir une couleur de base en Blanc 141 afin de peindre le produit des deux côtés."
	End Function
	''' <summary>
	''' A recommendation, not a rejection: a painted exterior that matches an available base color
	''' should be switched to that base color. The French partner is 75982.
	''' </summary>
	Private Function GetRuleMessage_75981() As String
		Return "You have chosen a painted exterior that is available as a base color. We recommend that you change your selection to a base color."
	End Function
	Private Function GetRuleMessage_75982() As String
		Return "Vous avez choisit une couleur de peinture extérieure qui est disponible comme couleur de base pour la porte. Nous recommandons de changer votre sélection pour une couleur de base."
	End Function
	Private Function GetRuleMessage_60954() As String
		Return "Please choose a White exterior base color in order to paint the exterior side."
	End Function
	Private Function GetRuleMessage_60955() As String
		Return "Veuillez choisir une couleur extérieure blanche afin de peindre l'extérieur du produit."
	End Function
	Private Function GetRuleMessage_60961() As String
		Return "Please choose a White interior base color in order to paint the interior side."
	End Function
	Private Function GetRuleMessage_60962() As String
		Return "Veuillez choisir une couleur intérieure blanche afin de peindre l'intérieur du produit."
	End Function
	''' <summary>
	''' Parts that cannot be painted each have their own pair: the security bar in 57852 and 57851,
	''' the footlock in 57855 and 57853, internal blinds in 57861 and 60959, and the interior handle
	''' in 58592 and 84339.
	''' </summary>
	Private Function GetRuleMessage_57852() As String
		Return "Please note that the security bar cannot be painted."
	End Function
	Private Function GetRuleMessage_57851() As String
		Return "Veuillez noter que la barre de sécurité ne peut être peinte."
	End Function
	Private Function GetRuleMessage_57853() As String
		Return "Attention, la barrure au seuil restera blanc 141."
	End Function
	Private Function GetRuleMessage_57855() As String
		Return "The footlock will remain white 141."
	End Function
	Private Function GetRuleMessage_57861() As String
		Return "Please note that internal blinds cannot be painted."
	End Function
	Private Function GetRuleMessage_60959() As String
		Return "Veuillez noter que les stores intégrés ne peuvent être peints."
	End Function
	Private Function GetRuleMessage_84339() As String
		Return "Attention, la poignée intérieure ne se peinture pas. Elle restera blanc ou brun commercial."
	End Function
	Private Function GetRuleMessage_58592() As String
		Return "The interior handle cannot be painted. It will stay white or commercial brown."
	End Function
	Private Function GetRuleMessage_59308() As String
		Return "Please note that the paint is applied to the inside and outside of the chosen panel set."
	End Function
	Private Function GetRuleMessage_59309() As String
		Return "Veuillez prendre notre que la peinture est appliquée à l'intérieur et à l'extérieur du jeu de panneaux choisi."
	End Function
	''' <summary>
	''' Colour-combination notices: 82848 and 82847 cover black outside with brown inside, and 82850
	''' and 82849 cover the reverse. In both pairs the English id is the higher number.
	''' </summary>
	Private Function GetRuleMessage_82848() As String
		Return "Please take note that you selected black as exterior color and brown as interior color."
	End Function
	Private Function GetRuleMessage_82847() As String
		Return "Veuillez prendre note que vous avez choisi une porte noire à l'extérieur et brune à l'intérieur."
	End Function
	Private Function GetRuleMessage_82850() As String
		Return "Please take note that you selected brown as exterior color and black as interior color."
	End Function
	Private Function GetRuleMessage_82849() As String
		Return "Veuillez prendre note que vous avez choisi une porte brune à l'extérieur et noire à l'intérieur."
	End Function
	''' <summary>
	''' Suggests a black interior handle when the interior is painted and the handle is white; the
	''' French partner is 90092.
	''' </summary>
	Private Function GetRuleMessage_90089() As String
		Return "Your door is painted interior with a white interior handle, a black interior handle is an available stock option."
	End Function
	Private Function GetRuleMessage_90092() As String
		Return "Votre porte est peinte à l'intérieur avec une poignée intérieure blanche, une poignée intérieure noire est une option disponible."
	End Function
	''' <summary>
	''' 13 3/4 is 13.75 inches, given as the deepest jamb that can be produced; the English partner
	''' is 84297.
	''' </summary>
	Private Function GetRuleMessage_84295() As String
		Return "La profondeur maximale des jambages que nous pouvons produire est de 13 3/4""."
	End Function
	Private Function GetRuleMessage_84297() As String
		Return "The maximum jamb depth we can produce is of 13 3/4""."
	End Function
	''' <summary>
	''' Price advice when a custom extension equals a standard base depth; the French partner is
	''' 87970.
	''' </summary>
	Private Function GetRuleMessage_87969() As String
		Return "The extension depth you have entered is available as a base jamb depth. Please select the regular depth for a better price."
	End Function
	Private Function GetRuleMessage_87970() As String
		Return "La dimension de vôtre extension sur mesure est la même que une profondeur de base. Veuillez changer pour une profondeur de base pour un meilleur prix."
	End Function
	''' <summary>
	''' Notice that patterned glass was placed on the inside row instead of the exterior row; the
	''' French partner is 58535.
	''' </summary>
	Private Function GetRuleMessage_58534() As String
		Return "You have selected to have a patterned glass on the inside row. The standard is to have this on the exterior row. Please verify."
	End Function
	Private Function GetRuleMessage_58535() As String
		Return "Vous avez choisi d'avoir un verre à motif sur la rangée intérieure. Généralement, ces verres vont sur la rangée extérieure. Veuillez vérifier."
	End Function
	''' <summary>
	''' Notice that a drawing may be inaccurate, with French partner 59336. STYL is used as written
	''' in both languages.
	''' </summary>
	Private Function GetRuleMessage_59335() As String
		Return "Please note that the STYL drawing is not accurate. Please refer to your brochure."
	End Function
	Private Function GetRuleMessage_59336() As String
		Return "Veuillez noter que le dessin de la STYL n'est pas exact. Veuillez vous référer a votre brochure."
	End Function
	''' <summary>
	''' The doubled quotes around J produce real quote marks, so the text reads The interior PVC "J"
	''' Trim. The French partner 59470 names the trim without quotes.
	''' </summary>
	Private Function GetRuleMessage_59469() As String
		Return "The interior PVC ""J"" Trim requires interior capping. Please adjust your answer"
	End Function
	Private Function GetRuleMessage_59470() As String
		Return "La moulure intérieure en J nécessite du recouvrement intérieur. Veuillez ajuster votre réponse."
	End Function
	''' <summary>
	''' French notice that the central meeting adapter is painted PVC; the English partner is 66460.
	''' </summary>
	Private Function GetRuleMessage_66459() As String
		Return "Veuillez noter que l'adaptateur de rencontre au centre serait fait de PVC peint."
	End Function
	Private Function GetRuleMessage_66460() As String
		Return "Please note that the central meeting adapter shall be made of painted PVC."
	End Function
	''' <summary>
	''' Explains that the anodized sill extension normally supplied with the brickmould is dropped
	''' because of the direct-set sidelite. The French partner is 66039.
	''' </summary>
	Private Function GetRuleMessage_66034() As String
		Return "The brickmould normally includes an anodized sill extension; however this cannot be done in this case due to the direct-set sidelite."
	End Function
	Private Function GetRuleMessage_66039() As String
		Return "La moulure à brique inclut normalement une extension de seuil anodisé; ceci ne peut être fait dans ce cas à cause de la présence du verre plein latéral."
	End Function
	''' <summary>
	''' Two near-identical pairs follow, 68270 with 68271 and 68272 with 68273. Each says the fixed
	''' panels come installed, with only small differences in wording.
	''' </summary>
	Private Function GetRuleMessage_68270() As String
		Return "Veuillez prendre note que ce produit sera livré avec les panneaux fixes installés."
	End Function
	Private Function GetRuleMessage_68271() As String
		Return "Please take note that this product will be delivered with the fixed panels installed."
	End Function
	Private Function GetRuleMessage_68272() As String
		Return "Veuillez prendre note que ce produit sera livré avec les panneaux fixes installé."
	End Function
	Private Function GetRuleMessage_68273() As String
		Return "Please take note that this product will be delivered with its fixed panels installed."
	End Function
	''' <summary>
	''' Upper-case notices of the centre panel's direction: 71757 and 71758 give left to right, and
	''' 71754 and 71756 give right to left.
	''' </summary>
	Private Function GetRuleMessage_71757() As String
		Return "VEUILLEZ NOTER QUE L'OPÉRATION DU PANNEAU CENTRAL SERA DE LA GAUCHE VERS LA DROITE."
	End Function
	Private Function GetRuleMessage_71758() As String
		Return "PLEASE NOTE THE OPERATION OF YOUR CENTER OPERATING PANEL IS FROM LEFT TO RIGHT."
	End Function
	Private Function GetRuleMessage_71754() As String
		Return "VEUILLEZ NOTER QUE L'OPÉRATION DU PANNEAU CENTRAL SERA DE LA DROITE VERS LA GAUCHE."
	End Function
	Private Function GetRuleMessage_71756() As String
		Return "PLEASE NOTE THE OPERATION OF YOUR CENTER OPERATING PANEL IS FROM RIGHT TO LEFT."
	End Function
	''' <summary>
	''' 72104 and 72105 say that painting the inside requires a mortise handle. 73381 and 73383
	''' below say that a mortise handle cannot be supplied in a kit.
	''' </summary>
	Private Function GetRuleMessage_72104() As String
		Return "Please note that a door with this choice of handle type cannot be painted on the inside.  To paint the inside, select a mortise handle."
	End Function
	Private Function GetRuleMessage_72105() As String
		Return "Veuillez noter qu'une porte avec ce choix de type de poignée ne peut pas être peinturée sur l'intérieur.  Pour peinturer l'intérieur, choisir une poignée mortaise."
	End Function
	Private Function GetRuleMessage_73381() As String
		Return "A mortise handle cannot be in a kit.  Please select another handle type, or another assembly type."
	End Function
	Private Function GetRuleMessage_73383() As String
		Return "Une poignée mortaise ne peut pas être en kit.  Veuillez sélectionner un autre type d'assemblage, ou bien un autre type de poignée."
	End Function
	''' <summary>
	''' English-only notice that this Low-E coating choice affects Energy Star eligibility.
	''' </summary>
	Private Function GetRuleMessage_90585() As String
		Return "Note: selecting this Low-E coating will make the door ineligible for Energy Star Certification."
	End Function
	''' <summary>
	''' Only the double quote is escaped in a Visual Basic literal, so the text yields 6'10" with
	''' the apostrophe kept as is. The French partner is 90047.
	''' </summary>
	Private Function GetRuleMessage_90045() As String
		Return "Lift and Slide not available on Belle-Vue Eclipse with a call height of 6'10""."
	End Function
	Private Function GetRuleMessage_90047() As String
		Return "Poignée levante et coulissante non disponible pour Belle-Vue Eclipse avec une hauteur de 6'10""."
	End Function
	''' <summary>
	''' Patio height ceilings: 57864 and 58515 give 81 3/16 inches, and 58423 and 58422 further down
	''' give 95 3/16 inches, exactly 14 inches more.
	''' </summary>
	Private Function GetRuleMessage_57864() As String
		Return "The maximum height of our patio doors is 81 3/16"""
	End Function
	Private Function GetRuleMessage_58515() As String
		Return "La hauteur maximum de cette porte patio est de 81 3/16"""
	End Function
	''' <summary>
	''' Patio width ceilings start here, each with one English and one French function. Partners are
	''' matched by the figure, not by id order: 94 1/8 pairs French 88508 with English 88507, and 94
	''' 1/4 pairs 80494 with 80493.
	''' </summary>
	Private Function GetRuleMessage_88508() As String
		Return "La largeur maximale de nos portes patio est 94 1/8"""
	End Function
	Private Function GetRuleMessage_88507() As String
		Return "The maximum width or our patio doors is 94 1/8"""
	End Function
	Private Function GetRuleMessage_80494() As String
		Return "La largeur maximale de nos portes patio est 94 1/4"""
	End Function
	Private Function GetRuleMessage_80493() As String
		Return "The maximum width or our patio doors is 94 1/4"""
	End Function
	''' <summary>
	''' 119 7/8 and 120 inches differ by 1/8 inch. 85173 and 85174 hold the first, 88511 and 88510
	''' the second, and 83696 and 83697 later repeat 120.
	''' </summary>
	Private Function GetRuleMessage_85173() As String
		Return "La largeur maximale de nos portes patio est de 119 7/8"""
	End Function
	Private Function GetRuleMessage_85174() As String
		Return "The maximum width or our patio doors is 119 7/8"""
	End Function
	Private Function GetRuleMessage_88511() As String
		Return "La largeur maximale de nos portes patio est de 120"""
	End Function
	Private Function GetRuleMessage_88510() As String
		Return "The maximum width or our patio doors is 120"""
	End Function
	''' <summary>
	''' The 140-inch limit is split across distant ids, with 57865 in French and 66172 in English.
	''' </summary>
	Private Function GetRuleMessage_57865() As String
		Return "La largeur maximale de nos portes patio est 140"""
	End Function
	Private Function GetRuleMessage_66172() As String
		Return "The maximum width or our patio doors is 140"""
	End Function
	Private Function GetRuleMessage_86718() As String
		Return "La largeur maximale de nos portes patio est 175 13/16"""
	End Function
	Private Function GetRuleMessage_86717() As String
		Return "The maximum width or our patio doors is 175 13/16"""
	End Function
	''' <summary>
	''' Interleaved pairs: French 66592 matches English 66593 for 141 1/2, while 86720 and 86719
	''' between them give 177 1/4.
	''' </summary>
	Private Function GetRuleMessage_66592() As String
		Return "La largeur maximale de nos portes patio est 141 1/2"""
	End Function
	Private Function GetRuleMessage_86720() As String
		Return "La largeur maximale de nos portes patio est 177 1/4"""
	End Function
	Private Function GetRuleMessage_86719() As String
		Return "The maximum width or our patio doors is 177 1/4"""
	End Function
	Private Function GetRuleMessage_66593() As String
		Return "The maximum width or our patio doors is 141 1/2"""
	End Function
	''' <summary>
	''' 88515 and 88516 give 139 7/8, and 88517 and 88518 give 175 11/16. 88519 and 88522 give 141
	''' 1/4, around 88520 and 88521 at 177 1/8.
	''' </summary>
	Private Function GetRuleMessage_88515() As String
		Return "La largeur maximale de nos portes patio est 139 7/8"""
	End Function
	Private Function GetRuleMessage_88516() As String
		Return "The maximum width or our patio doors is 139 7/8"""
	End Function
	Private Function GetRuleMessage_88517() As String
		Return "La largeur maximale de nos portes patio est 175 11/16"""
	End Function
	Private Function GetRuleMessage_88518() As String
		Return "The maximum width or our patio doors is 175 11/16"""
	End Function
	Private Function GetRuleMessage_88519() As String
		Return "La largeur maximale de nos portes patio est 141 1/4"""
	End Function
	Private Function GetRuleMessage_88520() As String
		Return "La largeur maximale de nos portes patio est 177 1/8"""
	End Function
	Private Function GetRuleMessage_88521() As String
		Return "The maximum width or our patio doors is 177 1/8"""
	End Function
	Private Function GetRuleMessage_88522() As String
		Return "The maximum width or our patio doors is 141 1/4"""
	End Function
	''' <summary>
	''' From here the English wording becomes this type of patio door. French 66173 pairs with
	''' English 86721 at 174 1/16, and 86722 pairs with 66174 at 138 7/16.
	''' </summary>
	Private Function GetRuleMessage_66173() As String
		Return "La largeur maximale de nos portes patio est 174 1/16"""
	End Function
	Private Function GetRuleMessage_86722() As String
		Return "La largeur maximale de nos portes patio est 138 7/16"""
	End Function
	Private Function GetRuleMessage_86721() As String
		Return "The maximum width of this type of patio door is 174 1/16"""
	End Function
	Private Function GetRuleMessage_66174() As String
		Return "The maximum width of this type of patio door is 138 7/16"""
	End Function
	''' <summary>
	''' 66594 and 66595 give 142 1/2 inches, and 86724 and 86723 give 178 1/4 inches.
	''' </summary>
	Private Function GetRuleMessage_66594() As String
		Return "La largeur maximale de nos portes patio est 142 1/2"""
	End Function
	Private Function GetRuleMessage_86724() As String
		Return "La largeur maximale de nos portes patio est 178 1/4"""
	End Function
	Private Function GetRuleMessage_86723() As String
		Return "The maximum width of this type of patio door is 178 1/4"""
	End Function
	Private Function GetRuleMessage_66595() As String
		Return "The maximum width of this type of patio door is 142 1/2"""
	End Function
	''' <summary>
	''' 88524 and 88526 give 173 15/16, and 88525 and 88527 give 138 5/16. 88528 and 88531 give 142
	''' 3/8, and 88529 and 88530 give 178 1/8.
	''' </summary>
	Private Function GetRuleMessage_88524() As String
		Return "La largeur maximale de nos portes patio est 173 15/16"""
	End Function
	Private Function GetRuleMessage_88525() As String
		Return "La largeur maximale de nos portes patio est 138 5/16"""
	End Function
	Private Function GetRuleMessage_88526() As String
		Return "The maximum width of this type of patio door is 173 15/16"""
	End Function
	Private Function GetRuleMessage_88527() As String
		Return "The maximum width of this type of patio door is 138 5/16"""
	End Function
	Private Function GetRuleMessage_88528() As String
		Return "La largeur maximale de nos portes patio est 142 3/8"""
	End Function
	Private Function GetRuleMessage_88529() As String
		Return "La largeur maximale de nos portes patio est 178 1/8"""
	End Function
	Private Function GetRuleMessage_88530() As String
		Return "The maximum width of this type of patio door is 178 1/8"""
	End Function
	Private Function GetRuleMessage_88531() As String
		Return "The maximum width of this type of patio door is 142 3/8"""
	End Function
	''' <summary>
	''' 138 3/16 is returned by 66170 in French and 57866 in English.
	''' </summary>
	Private Function GetRuleMessage_66170() As String
		Return "La largeur maximale de nos portes patio est 138 3/16"""
	End Function
	Private Function GetRuleMessage_86716() As String
		Return "La largeur maximale de nos portes patio est 186 15/16"""
	End Function
	Private Function GetRuleMessage_57866() As String
		Return "The maximum width or our patio doors is 138 3/16"""
	End Function
	Private Function GetRuleMessage_86715() As String
		Return "The maximum width or our patio doors is 185 15/16"""
	End Function
	''' <summary>
	''' 88534 with 88536 and 89351 with 89352 return the same 138 1/16 texts, so that width limit
	''' has two id pairs.
	''' </summary>
	Private Function GetRuleMessage_88534() As String
		Return "La largeur maximale de nos portes patio est 138 1/16"""
	End Function
	Private Function GetRuleMessage_88536() As String
		Return "The maximum width or our patio doors is 138 1/16"""
	End Function
	Private Function GetRuleMessage_89351() As String
		Return "La largeur maximale de nos portes patio est 138 1/16"""
	End Function
	Private Function GetRuleMessage_89352() As String
		Return "The maximum width or our patio doors is 138 1/16"""
	End Function
	Private Function GetRuleMessage_88535() As String
		Return "La largeur maximale de nos portes patio est 186 13/16"""
	End Function
	Private Function GetRuleMessage_88537() As String
		Return "The maximum width or our patio doors is 186 13/16"""
	End Function
	''' <summary>
	''' Panel sidelite width ceilings: 60258 and 60259 give 50 inches, spelled out as inches and
	''' pouces. 60260 and 60261 give 50 1/4 with the escaped inch mark.
	''' </summary>
	Private Function GetRuleMessage_60258() As String
		Return "The maximum width of this panel sidelite is 50 inches. Please adjust."
	End Function
	Private Function GetRuleMessage_60260() As String
		Return "The maximum width of this panel sidelite is 50 1/4"". Please adjust."
	End Function
	Private Function GetRuleMessage_60261() As String
		Return "La largeur maximale de ce panneau latéral est de 50 1/4"". Veuillez ajuster votre réponse."
	End Function
	Private Function GetRuleMessage_60259() As String
		Return "La largeur maximale de ce panneau latéral est de 50 pouces. Veuillez ajuster votre réponse."
	End Function
	''' <summary>
	''' 138 7/16 appears under several ids: 66174 and 86722 above, 66175 and 66176 here, and 66177
	''' and 66178 below.
	''' </summary>
	Private Function GetRuleMessage_66175() As String
		Return "The maximum width or our patio doors is 138 7/16"""
	End Function
	Private Function GetRuleMessage_66176() As String
		Return "La largeur maximale de nos portes patio est 138 7/16"""
	End Function
	''' <summary>
	''' 58417 and 58418 give 122 1/8 inches, and 58513 and 58512 below give 83 3/8 inches.
	''' </summary>
	Private Function GetRuleMessage_58417() As String
		Return "La largeur maximale de nos portes patio est 122 1/8"""
	End Function
	Private Function GetRuleMessage_58418() As String
		Return "The maximum width or our patio doors is 122 1/8"""
	End Function
	Private Function GetRuleMessage_58513() As String
		Return "La largeur maximale de nos portes patio est 83 3/8"""
	End Function
	Private Function GetRuleMessage_58512() As String
		Return "The maximum width or our patio doors is 83 3/8"""
	End Function
	Private Function GetRuleMessage_58423() As String
		Return "The maximum height of our patio doors is 95 3/16"""
	End Function
	Private Function GetRuleMessage_58422() As String
		Return "La hauteur maximale de nos portes patio est 95 3/16"""
	End Function
	''' <summary>
	''' 58421 and 58420 give 138 1/2 inches, and 84674 and 84675 give 191 1/2 inches, a difference
	''' of 53 inches.
	''' </summary>
	Private Function GetRuleMessage_58421() As String
		Return "La largeur maximale de nos portes patio est 138 1/2"""
	End Function
	Private Function GetRuleMessage_84674() As String
		Return "La largeur maximale de nos portes patio est 191 1/2"""
	End Function
	Private Function GetRuleMessage_58420() As String
		Return "The maximum width or our patio doors is 138 1/2"""
	End Function
	Private Function GetRuleMessage_84675() As String
		Return "The maximum width or our patio doors is 191 1/2"""
	End Function
	Private Function GetRuleMessage_66178() As String
		Return "La largeur maximale de nos portes patio est 138 7/16"""
	End Function
	''' <summary>
	''' 174 3/16 inches appears in French 86710 and English 86714.
	''' </summary>
	Private Function GetRuleMessage_86710() As String
		Return "La largeur maximale de nos portes patio est 174 3/16"""
	End Function
	Private Function GetRuleMessage_66177() As String
		Return "The maximum width or our patio doors is 138 7/16"""
	End Function
	Private Function GetRuleMessage_86714() As String
		Return "The maximum width or our patio doors is 174 3/16"""
	End Function
	''' <summary>
	''' 58509 and 58510 give 94 inches. 83696 and 83697 give 120 inches, the same figure as 88511
	''' and 88510.
	''' </summary>
	Private Function GetRuleMessage_58509() As String
		Return "La largeur maximale de nos portes patio est 94"""
	End Function
	Private Function GetRuleMessage_83696() As String
		Return "La largeur maximale de nos portes patio est 120"""
	End Function
	Private Function GetRuleMessage_58510() As String
		Return "The maximum width or our patio doors is 94"""
	End Function
	Private Function GetRuleMessage_83697() As String
		Return "The maximum width or our patio doors is 120"""
	End Function
	''' <summary>
	''' Hybrid toplite minimum jamb depths: 89800 and 89802 give 6 5/8 (6.625) inches, and 89805 and
	''' 89806 give 6 1/4 (6.25) inches, 3/8 inch less.
	''' </summary>
	Private Function GetRuleMessage_89800() As String
		Return "Hybrid Toplites are only available on doors with a  minimum jamb depth of 6 5/8"""
	End Function
	Private Function GetRuleMessage_89802() As String
		Return "Les impostes hybride ne sont disponible qu'avec un jambage d'une profondeure de 6 5/8"" minimum"
	End Function
	Private Function GetRuleMessage_89805() As String
		Return "Hybrid Toplites are only available on doors with a minimum jamb depth of 6 1/4"""
	End Function
	Private Function GetRuleMessage_89806() As String
		Return "Les impostes hybride ne sont disponible qu'avec un jambage d'une profondeure de 6 1/4"" minimum"
	End Function
	''' <summary>
	''' Sets a 130-inch ceiling on direct-set glass width. In the French partner 73759, doubled
	''' quotes put verre plein inside real quote marks.
	''' </summary>
	Private Function GetRuleMessage_73758() As String
		Return "A direct set's glass cannot be wider than 130 inches.  Please reduce the product's width."
	End Function
	Private Function GetRuleMessage_73759() As String
		Return "Le verre d'un produit ""verre plein"" ne peut pas être plus large que 130 pouces.  Veuillez réduire la largeur du produit."
	End Function
	''' <summary>
	''' Notice that the grille drawing may be inaccurate for this unit type; the French partner is
	''' 62823.
	''' </summary>
	Private Function GetRuleMessage_62822() As String
		Return "Please note that the grille drawing may be inaccurate for this unit type."
	End Function
	Private Function GetRuleMessage_62823() As String
		Return "Veuillez noter qu'il se peut que le dessin des grilles soit erroné pour ce type d'unité."
	End Function
	''' <summary>
	''' Defines how the spacing figure is measured, from the top of the visible glass to the bottom
	''' of the lowest grille bar. The French partner is 73875.
	''' </summary>
	Private Function GetRuleMessage_73873() As String
		Return "Please note that the spacing is measured from the top of the visible glass to the bottom of the lowest grille bar."
	End Function
	Private Function GetRuleMessage_73875() As String
		Return "Veuillez prendre note que l'espacement est mesuré du haut du verre visible jusqu'au bas de la barre de carrelage la plus basse."
	End Function
	''' <summary>
	''' Last pair, 90250 and 90251, advises selecting no grilles instead of a Valencia pattern with
	''' no divisions.
	''' </summary>
	Private Function GetRuleMessage_90250() As String
		Return "You have Selected a Valencia pattern with no divisions.If you do not want grills in this unit it is preferable to not select any grills."
	End Function
	Private Function GetRuleMessage_90251() As String
		Return "Vous avez sélectionné des grilles Valencia avec aucune division. Il est préférable de ne pas mettre de grilles du tout si votre intention est de ne pas en avoir dans cette unité."
	End Function
#End Region

End Class
