using System.Collections;
using System.Collections.Generic;

namespace WeltaRia.BusinessLogic
{
    public class DCDrawingList : List<DCDrawing>
    {
        public DCDrawingList()
            : base()
        {
        }

        public DCDrawingList(int capacity)
            : base(capacity)
        {
        }

        public DCDrawingList(IEnumerable<DCDrawing> collection)
            : base(collection)
        {
        }

        /// <summary>
        /// Linear scan that returns the first drawing whose section has this number, or null when
        /// none match. A drawing with a null DS makes this throw.
        /// </summary>
        public DCDrawing FindByDrawMeNumber(int dmn)
        {
            foreach (DCDrawing DCD in this)
            {
                if (DCD.DS.DrawMeNumber == dmn)
                    return DCD;
            }

            return null;
        }

        /// <summary>
        /// Marks every drawing at once. For example, passing true forces every bill of materials to
        /// be regenerated.
        /// </summary>
        public void SetOutOfDate(bool value)
        {
            foreach (DCDrawing DCD in this)
            {
                DCD.OutOfDate = value;
            }
        }
    }

    public class DCDrawing
    {
        public ArrayList oPCS;
        public DrawingSection DS;

        // If OutOfDate is true, the Bill of Materials must be regenerated

        public bool OutOfDate;

        // If Overridden is true, then the Dimensional Control wants to override the default settings.  That is
        // how we support the "Override Suggested Width/Height" check box

        public bool Overridden;

        /// <summary>
        /// A new drawing starts out of date, so its bill of materials is generated on first use.
        /// </summary>
        public DCDrawing(DrawingSection DS)
        {
            this.DS = DS;
            OutOfDate = true;
            Overridden = false;
            oPCS = null;
        }
    }
}
