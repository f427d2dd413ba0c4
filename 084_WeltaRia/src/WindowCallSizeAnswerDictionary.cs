using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A set of call sizes (each width and height pair once) for the call-size grid.
    /// </summary>
    public class WindowCallSizeAnswerDictionary : Dictionary<WeltaRia.WindowCallSizeAnswer, WeltaRia.WindowCallSizeAnswer>
    {
    }
}
