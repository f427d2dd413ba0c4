' Holds the user-facing text of configuration rule messages for this partial class, which inherits
' NonCS_CalcLimitations. Every member is a private parameterless function that returns one
' constant string literal. Nothing is computed, read from state or shared between calls, so any
' call order gives the same result. Most messages come as an English and a French wording whose
' numeric suffixes sit next to each other, though which language takes the lower number varies
' from pair to pair. Because the functions are private, only code of this same class can reach
' them.
Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations
    
    ''' <summary>
    ''' Doubled quotes inside a VB string literal stand for one quote character, so the returned
    ''' text starts with 2" (an inch mark) instead of the literal ending early.
    ''' </summary>
    Private Function GetRuleMessage_90593() As String
        Return "2"" SDL Can only be applied on either fully Horizontal or Vertical bars. Crossing bars cannot be done for this particular grill type."
    End Function
    
    ''' <summary>
    ''' French wording of the grill restriction returned by GetRuleMessage_90593, using the same
    ''' doubled-quote escape.
    ''' </summary>
    Private Function GetRuleMessage_90595() As String
        Return "Les SDL de 2"" peuvent être seulent appliqué complètement Horizontalement ou Verticalement. Les croisements ne peuvent pas être produit pour ce type de grille."
    End Function
    
    ''' <summary>
    ''' Here the French text takes the lower number and GetRuleMessage_74301 holds the English one,
    ''' the reverse of the pair above.
    ''' </summary>
    Private Function GetRuleMessage_74300() As String
        Return "Aucun Résultats pour cette recherche"
    End Function
    
    Private Function GetRuleMessage_74301() As String
        Return "No Results for this part search."
    End Function
    
    ''' <summary>
    ''' Paired with the French text in GetRuleMessage_79793, so a change to the color name or its
    ''' code belongs in both strings to keep them in step.
    ''' </summary>
    Private Function GetRuleMessage_79792() As String
        Return "PVC Base Color of toplite must be Cream White (137) on a 2-Plus-2, if sliding door is not painted on the exterior side."
    End Function
    
    Private Function GetRuleMessage_79793() As String
        Return "Couleur de base de l'imposte doit être Blanc Crème (137) sur une 2-Plus-2, si la porte patio n'est pas peinturée sur son côté extérieur."
    End Function
    
    ''' <summary>
    ''' French comes first in this pair as well, with GetRuleMessage_84708 giving the English.
    ''' </summary>
    Private Function GetRuleMessage_84707() As String
        Return "Svp. prendre note que tous les gabarits sont sujet à approbation."
    End Function
    
    Private Function GetRuleMessage_84708() As String
        Return "Please note all templates are subject to approval."
    End Function
    
    ''' <summary>
    ''' Handle messages 90234, 90237 and 90230 share their opening sentence and differ only in which
    ''' handle choice they suggest; each has a French counterpart one or two numbers higher.
    ''' </summary>
    Private Function GetRuleMessage_90234() As String
        Return "Your mortaise handle will not be painted the same color as the door. If you wish it to be, pick a Black/White or Black/Black handle."
    End Function
    
    Private Function GetRuleMessage_90235() As String
        Return "Votre poignée mortaise ne sera pas peinturée. Si vous souhaitez que la poignée suive la couleur de la porte, sélectionnez une poignée noire/blanche ou noire/noire."
    End Function
    
    Private Function GetRuleMessage_90237() As String
        Return "Your mortaise handle will not be painted the same color as the door. If you wish it to be, pick a Brown/White handle."
    End Function
    
    Private Function GetRuleMessage_90238() As String
        Return "Votre poignée mortaise ne sera pas peinturée. Si vous souhaitez que la poignée suive la couleur de la porte, sélectionnez une poignée brune/blanche."
    End Function
    
    Private Function GetRuleMessage_90230() As String
        Return "Your mortaise handle will not be painted the same color as the door. If you wish it to be, select the White handle and set the Paint Exterior Handle question to Yes."
    End Function
    
    Private Function GetRuleMessage_90232() As String
        Return "Votre poignée mortaise ne sera pas peinturé. Si vous souhaitez que la poignée suive la couleur de la porte, sélectionnez la poignée blanche et assignez la valeur Oui à la question Peinturer la poignée."
    End Function
    
    ''' <summary>
    ''' In this pair the English text has the higher number, 90242, and the French text the lower,
    ''' 90241.
    ''' </summary>
    Private Function GetRuleMessage_90242() As String
        Return "Your mortaise handle will not be painted and will stay White."
    End Function
    
    Private Function GetRuleMessage_90241() As String
        Return "Votre poignée mortaise ne sera pas peinturé et restera blanche."
    End Function
    
    ''' <summary>
    ''' Messages 81391, 81393, 81395 and 81396 differ only in the door color they name, and none of
    ''' them has a French wording among these functions.
    ''' </summary>
    Private Function GetRuleMessage_81391() As String
        Return "You have selected a brown exterior color for your door while you handle color is not. Please validate that this is what you want."
    End Function
    
    Private Function GetRuleMessage_81393() As String
        Return "You have selected a black exterior color for your door while you handle color is not. Please validate that this is what you want."
    End Function
    
    Private Function GetRuleMessage_81395() As String
        Return "You have selected a Clear Anodized color for your door while you handle color is not. Please validate that this is what you want."
    End Function
    
    Private Function GetRuleMessage_81396() As String
        Return "You have selected a Cream White color for your door while you handle color is not. Please validate that this is what you want."
    End Function
    
    ''' <summary>
    ''' French comes first again, and GetRuleMessage_88357 returns the matching English notice.
    ''' </summary>
    Private Function GetRuleMessage_88356() As String
        Return "Avant de mettre cette commande en production, SVP prendre note que vous devez nous envoyer un échantillon de couleur et vous devez ensuite approuver notre reproduction de cette couleur."
    End Function
    
    Private Function GetRuleMessage_88357() As String
        Return "Please note that a color sample needs to be sent to Lakeview Doors and our color reproduction must be approved by you before the order is processed."
    End Function
End Class
