''' <summary>
''' ParentADPTypes enumeration
''' </summary>
''' <remarks></remarks>
Public Enum ParentADPTypes
    ''' <summary>
    ''' NotSpecified is 0, so a default value is neither Generic nor FullManagement. Code that must
    ''' tell them apart should check for it.
    ''' </summary>
    NotSpecified

    ''' <summary>An ADP that only has general information, but that information (bounding geometry, etc) can not be used for any management stuff.</summary>
    ''' <remarks>ie if an ADP is contained within the widthxheight box, but that box is icky, it is a generic bounding box and thus is generic.  If it contains points and other geometry that can be used to determine other information, then it is a full management view.</remarks>
    Generic

    ''' <summary>An ADP that contains enough information for management purposes (recalculation, etc)</summary>
    ''' <remarks>An ADP that contains technical canvas geometry such that the ADPs and other information within the ADP can be managed programatically.</remarks>
    FullManagement
End Enum
