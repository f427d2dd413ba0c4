using System;

namespace WeltaRia
{
    /***********************************************************************\
    **    class TDLGlass represents the TDL glass pane in the design       **
    **    this object contains information related to a glass object       **
    **    it inherits from Glass                                           **
    **    this object is serializable and is filed within an window object **
   \***********************************************************************/
    [Serializable]   
    public class TDLGlass : Glass
    {
    }// end class glass
}// end namespace
