using System.Collections.Generic;

namespace WeltaRia
{
    public class DrawingSectionList : List<DrawingSection>
    {
        /// <summary>The section drawn by that DrawMe number; null when there is none.</summary>
        public DrawingSection FindByDrawMeNumber(int drawMeNumber)
        {
            return Find(ds => ds.DrawMeNumber == drawMeNumber);
        }
    }
}
